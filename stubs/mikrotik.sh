#!/usr/bin/env bash
# Stand-in for a Mikrotik router: Debian's OpenSSH server on 127.0.0.1 port 22, whose login user
# runs stubs/routeros (RouterOS's firewall address list) as a forced command.
# Usage, as root, with openssh-server installed: stubs/mikrotik.sh USER PASSWORD
set -euo pipefail
user=$1 pass=$2
here=$(cd "$(dirname "$0")" && pwd)
dotnet build -nologo -v q "$here/routeros" >/dev/null
id "$user" >/dev/null 2>&1 || useradd -m -s /bin/sh "$user"
echo "$user:$pass" | chpasswd
home=$(getent passwd "$user" | cut -d: -f6)
install -o "$user" -m 755 "$here/routeros/bin/Debug/net48/routeros.exe" "$home/routeros.exe"
ssh-keygen -A >/dev/null
mkdir -p /run/sshd
conf=/etc/ssh/mikrotik-standin.conf
cat > "$conf" <<CONF
ListenAddress 127.0.0.1
Port 22
HostKey /etc/ssh/ssh_host_ed25519_key
HostKey /etc/ssh/ssh_host_rsa_key
UsePAM yes
PasswordAuthentication yes
KbdInteractiveAuthentication yes
PidFile /run/sshd-mikrotik-standin.pid
Match User $user
    ForceCommand /usr/bin/mono $home/routeros.exe
CONF
[ -f /run/sshd-mikrotik-standin.pid ] && kill "$(cat /run/sshd-mikrotik-standin.pid)" 2>/dev/null && sleep 1
/usr/sbin/sshd -f "$conf"
