' Watches the Application, Security and System event logs, counts failed-login records per client
' address, and blocks an address once its count reaches the configured threshold. Blocking runs a
' command either over SSH on a remote device or through cmd.exe, depending on mVars.intSystem.
' Each blocked address goes into a sorted history file and into the dtIp table, which is saved as
' IPList.json with a UTC time and status 1. A one-minute timer later sets aged rows to status 0,
' so those addresses are counted again. The form lives in the tray, and closing it only hides it
' until ClosingApp confirms an exit.
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text
Imports Newtonsoft.Json
Imports Renci.SshNet

Public Class FrmAudit
    ''' <summary>
    ''' Stays False until ClosingApp gets a Yes answer; while it is False, FrmAudit_FormClosing
    ''' cancels every close, so the window's close box only hides the form to the tray.
    ''' </summary>
    Dim DoClose As Boolean = False

    ''' <summary>
    ''' These signatures match LstAdd and CountIPU, so both methods can post themselves through
    ''' BeginInvoke when an event-log watcher thread calls them.
    ''' </summary>
    Delegate Sub LstAddInvoke(ByVal st As String)
    Delegate Sub CountIPUInvoke()

    ''' <summary>
    ''' Filled in Load from the current process, and shown in the startup question about the
    ''' scheduled task. If the lookup throws, it is set to empty and the id to 0.
    ''' </summary>
    Public mProcessName As String
    Public mIntProcId As Integer
    ''' <summary>
    ''' Busy flag for Watcher_EventRecordWritten, which all three watchers share. While it is set,
    ''' an arriving record is dropped rather than queued.
    ''' </summary>
    Dim bolRunning As Boolean
    ''' <summary>
    ''' TmrIP_Tick uses this value twice: as the number of ticks between checks, and as the age in
    ''' minutes after which an active row is released. With 1 and a 60000 ms interval, every tick
    ''' checks, and a ban written at 10:00:00 UTC is released on the first tick after 10:01:00.
    ''' </summary>
    Dim intMinTempList As Integer = 1

    ''' <summary>
    ''' Set in Load to the executable's folder and passed to the scheduled task as its working
    ''' directory, because the log and list files are opened by relative name.
    ''' </summary>
    Dim CurrentDir As String

    Private ReadOnly ts As New Microsoft.Win32.TaskScheduler.TaskService()
    ''' <summary>
    ''' List_task looks for this exact name in the root folder, so a renamed assembly makes Load ask
    ''' again and register another task.
    ''' </summary>
    Private ReadOnly strNombreTarea As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name

    Private taskStartTime As DateTime
    ''' <summary>
    ''' Set False in Load. When it is True, the scheduled-task check and its prompt are skipped.
    ''' </summary>
    Dim bolDebug As Boolean
    Dim bolLoaded As Boolean

    Private Sub FrmAudit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Mono raises Load again each time it recreates the window, so all of this runs once.
        If bolLoaded Then Exit Sub
        bolLoaded = True
        bolDebug = False
        ' CodeBase is a URI. LocalPath turns it back into a file system path, and its directory is
        ' the task's working directory.
        CurrentDir = New Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath
        CurrentDir = IO.Path.GetDirectoryName(CurrentDir)

        ' Shows the tray icon first, so the program stays reachable once the form hides at the end
        ' of Load.
        Inicio_ni()

        mVars.lstAddresses.Clear()
        mVars.lstAddressesHistory.Clear()
        ' Order matters: PrepDatatable builds an empty ip/date/status table, and ReadListString
        ' then replaces it with IPList.json when that file exists. Swapping the two calls would
        ' discard the saved bans.
        mVars.ReadCFGData()
        PrepDatatable()
        ReadListString()

        Me.WindowState = FormWindowState.Minimized
        ' No filter is given, so every record written to each log reaches
        ' Watcher_EventRecordWritten on a watcher thread, and the handler picks records by event
        ' ID.
        Dim eventLogQuery As New Eventing.Reader.EventLogQuery("Application", Eventing.Reader.PathType.LogName)
        Dim eventLogWatcher As New Eventing.Reader.EventLogWatcher(eventLogQuery)
        AddHandler eventLogWatcher.EventRecordWritten, New EventHandler(Of Eventing.Reader.EventRecordWrittenEventArgs)(AddressOf Watcher_EventRecordWritten)
        eventLogWatcher.Enabled = True

        Dim eventLogQuery2 As New Eventing.Reader.EventLogQuery("Security", Eventing.Reader.PathType.LogName)
        Dim eventLogWatcher2 As New Eventing.Reader.EventLogWatcher(eventLogQuery2)
        AddHandler eventLogWatcher2.EventRecordWritten, New EventHandler(Of Eventing.Reader.EventRecordWrittenEventArgs)(AddressOf Watcher_EventRecordWritten)
        eventLogWatcher2.Enabled = True

        Dim eventLogQuery3 As New Eventing.Reader.EventLogQuery("System", Eventing.Reader.PathType.LogName)
        Dim eventLogWatcher3 As New Eventing.Reader.EventLogWatcher(eventLogQuery3)
        AddHandler eventLogWatcher3.EventRecordWritten, New EventHandler(Of Eventing.Reader.EventRecordWrittenEventArgs)(AddressOf Watcher_EventRecordWritten)
        eventLogWatcher3.Enabled = True

        LstAdd(" - Process Started.....")
        bolRunning = False

        Try
            mProcessName = Process.GetCurrentProcess().ProcessName
            mIntProcId = Process.GetCurrentProcess().Id
        Catch ex As Exception
            mProcessName = String.Empty
            mIntProcId = 0
        End Try

        If Not bolDebug Then
            ' The question appears only when List_task finds no task. Answering No registers
            ' nothing, so the question comes back on the next start.
            If Not List_task() AndAlso MessageBox.Show("Desea executar " & mProcessName & " al inicio de sesion?", "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                Create_task()
            End If
        End If

        ' One tick per minute; both the tick counter and the minute arithmetic in TmrIP_Tick
        ' assume this interval.
        TmrIP.Interval = 60000
        TmrIP.Enabled = True
        With Button1
            .Focus()
        End With

        Me.ShowInTaskbar = False
        Me.WindowState = FormWindowState.Minimized
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' For ID 18456 with the qualifier text checked below, the client address is taken from the
    ''' bracketed part of the description. Addresses already active in dtIp are ignored, and the
    ''' others are logged and appended to lstAddresses. ID 4625 only writes a timestamped line.
    ''' Records with any other ID pass through untouched.
    ''' </summary>
    Sub Watcher_EventRecordWritten(ByVal sender As Object, ByVal e As Eventing.Reader.EventRecordWrittenEventArgs)
        If bolRunning Then
            Exit Sub
        End If

        Try
            Dim address As String
            Dim date_event As String
            Dim date_created As Date
            Dim event_str As String
            Dim event_type As String

            ' IDs are compared as text, so each Case label is a string.
            Select Case e.EventRecord.Id.ToString
                Case "18456", "4625" ' Failed login
                    ' Set before parsing, so records that other watchers deliver meanwhile are
                    ' skipped.
                    bolRunning = True
                    Try
                        Select Case e.EventRecord.Id.ToString
                            Case "18456" ' MSSQL failed login
                                ' Other 18456 records fall through here without any log line.
                                If e.EventRecord.Qualifiers.ToString = "49152" Then
                                    date_created = e.EventRecord.TimeCreated.Value
                                    date_event = date_created.ToString("yyyy/MM/dd HH:mm:ss:ffff")
                                    event_str = e.EventRecord.FormatDescription
                                    event_type = "MSSQL"
                                    address = event_str.Substring(event_str.IndexOf("[") + 1, event_str.IndexOf("]", event_str.IndexOf("[")) - event_str.IndexOf("[") - 1).Split(":")(1).Trim

                                    Try
                                        ' Quotes are doubled so the address cannot end the filter
                                        ' string. If the lookup throws, the empty Catch lets the
                                        ' record be counted as if the address were not active. The
                                        ' early exit must clear the flag itself, because it skips
                                        ' the reset at the end.
                                        If mVars.dtIp.Select("ip like '" & address.Replace("'", "''") & "' AND status = 1", "").Count > 0 Then
                                            bolRunning = False
                                            Exit Sub
                                        End If
                                    Catch ex2 As Exception
                                    End Try

                                    WriteLogFile(String.Format("{0} - {1} - {2}", date_event, event_type, event_str))
                                    mVars.lstAddresses.Add(address)
                                    LstAdd(String.Format("{0} - {1} : {2} Event: {3}", event_type, address, mVars.lstAddresses.ToArray.Where(Function(x) x = address).Count, date_event))

                                    ' Checks each distinct non-blank address against
                                    ' intCountFailedLogin.
                                    For Each value In mVars.lstAddresses.ToArray.Where(Function(x) Not String.IsNullOrEmpty(x.Trim)).Distinct.ToArray
                                        If mVars.lstAddresses.ToArray.Where(Function(x) x = value).Count >= mVars.intCountFailedLogin Then
                                            If mVars.bolRunCmd Then
                                                ' After the attempt, every occurrence of the current
                                                ' address is removed, whether or not AddToBan
                                                ' succeeded, so its count starts again from zero.
                                                AddToBan(address, event_type)
                                                mVars.lstAddresses.RemoveAll(Function(x) x = address)
                                            Else
                                                ' Counts are never cleared on this path, so this
                                                ' line repeats for each later record while the
                                                ' address stays at or over the threshold.
                                                LstAdd("No CMD configured.")
                                            End If
                                        End If
                                    Next
                                End If

                            Case "4625"
                                event_type = "RDP"
                                LstAdd(String.Format("{0} - {1}", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff"), event_type))
                                WriteLogFile(String.Format("{0} - {1}", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff"), event_type))
                        End Select

                    Catch ex As Exception
                        address = "0.0.0.0"
                        LstAdd(ex.Message)
                    End Try
            End Select

        Catch ex As Exception
            ' Errors outside the inner Try go to both log files, but not to the list.
            WriteLogFile(String.Format("{0} - {1}", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff"), ex.Message))
            WriteErrorLogFile(String.Format("{0} - {1}", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff"), ex.Message))
        End Try

        ' Reached for every record, including ones whose ID never set the flag.
        bolRunning = False
    End Sub

    ''' <summary>
    ''' Calls from other threads post themselves with BeginInvoke and return at once, so their lines
    ''' appear later, in posting order. Each line starts with local time to four decimal places of a
    ''' second. The list scrolls to the newest line, and LblCount shows the number of lines with
    ''' thousands separators.
    ''' </summary>
    Sub LstAdd(ByVal st As String)
        If LstData.InvokeRequired Then
            Dim d As New LstAddInvoke(AddressOf Me.LstAdd)
            LstData.BeginInvoke(d, New Object() {st})
        Else
            Dim strDateM As String

            strDateM = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff")

            LstData.Items.Add(String.Format("{0} >>/> {1}", strDateM, st))
            LstData.TopIndex = LstData.Items.Count - 1
            LstData.ClearSelected()
            LblCount.Text = LstData.Items.Count.ToString("#,##0")
        End If
    End Sub

    ''' <summary>
    ''' Shows the number of entries in lstAddressesHistory, marshalled to the UI thread in the same
    ''' way as LstAdd.
    ''' </summary>
    Sub CountIPU()
        If LblCountIP.InvokeRequired Then
            Dim d As New CountIPUInvoke(AddressOf Me.CountIPU)
            LblCountIP.BeginInvoke(d)
        Else
            LblCountIP.Text = "Blocked IPs: " & mVars.lstAddressesHistory.Count.ToString("#,##0")
        End If
    End Sub

    ''' <summary>
    ''' Opens, appends one line to and closes SQLAudit.log in the current directory on each call.
    ''' Any I/O error is swallowed, so a failed write never stops event handling.
    ''' </summary>
    Sub WriteLogFile(ByVal strW As String)
        'Escribe en log
        Try
            Dim w As StreamWriter = New StreamWriter("SQLAudit.log", True)
            w.WriteLine(strW)
            w.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as WriteLogFile, for SQLAudit.err.log.
    ''' </summary>
    Sub WriteErrorLogFile(ByVal strW As String)
        Try
            Dim w As StreamWriter = New StreamWriter("SQLAudit.err.log", True)
            w.WriteLine(strW)
            w.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the history in place and rewrites IPLogs.log completely, one address per line. Errors
    ''' are swallowed.
    ''' </summary>
    Sub WriteListString()
        'Escribe IPs agregadas del blacklist
        Try
            mVars.lstAddressesHistory.Sort()

            Using writer As StreamWriter = New StreamWriter("IPLogs.log", False)
                For Each str As String In mVars.lstAddressesHistory
                    writer.WriteLine(str)
                Next
                writer.Flush()
                writer.Close()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the history from IPLogs.log, trimming each line; blank lines become empty entries.
    ''' It then rewrites the file sorted and refreshes the count. If IPList.json exists, dtIp is
    ''' replaced by its content; a parse error is swallowed and dtIp keeps its previous table.
    ''' </summary>
    Sub ReadListString()
        'Lee lista de IPs agregados del blacklist
        Dim sline As String

        Try
            mVars.lstAddressesHistory.Clear()

            If System.IO.File.Exists("IPLogs.log") Then
                For Each sline In System.IO.File.ReadAllLines("IPLogs.log")
                    mVars.lstAddressesHistory.Add(sline.Trim)
                Next

            End If

            WriteListString()
            CountIPU()

            If System.IO.File.Exists("IPList.json") Then
                ' This table's columns come from the JSON, not from PrepDatatable, so the indexes
                ' 0, 1 and 2 used elsewhere depend on the file keeping the ip, date, status order
                ' that WriteIPJson writes.
                mVars.dtIp = JsonConvert.DeserializeObject(Of DataTable)(System.IO.File.ReadAllText("IPList.json"))
            End If

        Catch ex As Exception
        End Try
    End Sub

    Sub PrepDatatable()
        mVars.dtIp = New DataTable
        mVars.dtIp.TableName = "ip"
        mVars.dtIp.Columns.Add("ip", GetType(String))
        mVars.dtIp.Columns.Add("date", GetType(DateTime))
        mVars.dtIp.Columns.Add("status", GetType(Integer))
    End Sub

    Sub WriteIPJson()
        Try
            ' An empty table is skipped, so the file keeps its previous content.
            If mVars.dtIp.Rows.Count > 0 Then
                Dim strCadena As String = JsonConvert.SerializeObject(mVars.dtIp, Formatting.Indented)
                ' False means the file is written without a byte order mark.
                Dim utf8 As New UTF8Encoding(False)
                Using writer As StreamWriter = New StreamWriter("IPList.json", False, utf8)
                    writer.Write(strCadena)
                End Using
            End If
        Catch ex As Exception
            WriteErrorLogFile(("WriteIPJson Error - " & ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the chosen blocking step succeeds: the SSH command ran without an
    ''' exception (intSystem 0), or cmd.exe exited with code 0 (intSystem 1). Any other intSystem
    ''' value blocks nothing and returns False. Only on success is the address's dtIp row activated
    ''' and the JSON saved.
    ''' </summary>
    Function AddToBan(ByVal strAddress As String, strSys As String) As Boolean
        'Agrega direcciones bloqueadas al mikrotik
        Dim pRetorno As Boolean

        Dim stdOutput As String = String.Empty
        Dim errOutput As String = String.Empty

        ' Printed before validation, so this line also appears for invalid or excluded addresses.
        LstAdd("Banned IP = " & strAddress)

        Try
            Dim ipCheck As IPAddress = Nothing
            ' Only text that parses as an IP address reaches the command templates below.
            If Not IPAddress.TryParse(strAddress, ipCheck) Then
                LstAdd("Invalid address=" & strAddress)
                AddToBan = False
                Exit Function
            End If

            Dim cmdMik As String = mVars.strCmdBlacklist
            cmdMik = cmdMik.Replace("$ipaddress", strAddress)
            cmdMik = cmdMik.Replace("$list", mVars.strMList)
            cmdMik = cmdMik.Replace("$timeout", mVars.strTimeOut)

            Dim cmdWin As String = mVars.strCmdPSBlacklist
            cmdWin = cmdWin.Replace("$ipaddress", strAddress)

            ' The history entry is written before the exclusion check and before the blocking
            ' attempt, so excluded and failed addresses also appear in IPLogs.log and in the
            ' Blocked IPs count.
            If Not mVars.lstAddressesHistory.Contains(strAddress) Then
                mVars.lstAddressesHistory.Add(strAddress)
                WriteListString()
                CountIPU()
            End If

            'check for excluded addresses
            Dim boolExcept As Boolean
            boolExcept = False

            If String.IsNullOrEmpty(mVars.strMExcludedIPs) = False Then
                ' Exclusions are a semicolon-separated list of whole or partial addresses.
                Dim slist As String() = mVars.strMExcludedIPs.Split(";")

                For Each v In slist
                    ' Entries match whole octets: 10.1. covers 10.1.2.3, 10.1.1.1 does not cover
                    ' 10.1.1.15, and an empty entry covers nothing.
                    If (strAddress & ".").StartsWith(v.TrimEnd(".") & ".") Then
                        boolExcept = True
                    End If
                Next
            End If

            If boolExcept Then
                LstAdd("Excluded address=" & strAddress)
                AddToBan = False
                boolExcept = False
                Exit Function
            End If

            ' Password and keyboard-interactive authentication are offered for the same user.
            ' RunCommand's output and exit status are not read, so only an exception, for example
            ' on connect or login, makes the result False.
            If mVars.intSystem = 0 Then
                Dim psma As PasswordAuthenticationMethod
                Dim kiam As KeyboardInteractiveAuthenticationMethod
                Dim connfI As ConnectionInfo

                psma = New Renci.SshNet.PasswordAuthenticationMethod(mVars.strMUser, mVars.strMPass)
                kiam = New Renci.SshNet.KeyboardInteractiveAuthenticationMethod(mVars.strMUser)
                connfI = New Renci.SshNet.ConnectionInfo(mVars.strMAddr, mVars.strMUser, psma, kiam)

                Try
                    Using cliSSH As New Renci.SshNet.SshClient(connfI)
                        cliSSH.Connect()
                        cliSSH.RunCommand(cmdMik)
                        cliSSH.Disconnect()
                    End Using

                    LstAdd(String.Format("Mikrotik added address={0} to: {1}", strAddress, mVars.strMList))
                    WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & strSys & " - " & "Sent " & strAddress & " to Mikrotik.")

                    pRetorno = True

                Catch ex As Exception
                    LstAdd("Add to mikrotik - " & ex.Message)
                    WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & strSys & " - " & ex.Message)
                    WriteErrorLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & ex.Message)
                    pRetorno = False
                End Try
            End If

            ' Verb has no effect while UseShellExecute is False, so cmd.exe runs with this
            ' process's own rights. The elevation comes from how the program was started, for
            ' example by the highest-level task that Create_task registers.
            If mVars.intSystem = 1 Then
                Try
                    'agrega la ip al firewall de windows
                    WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & strSys & " - CMD -- " & cmdWin)

                    Try
                        Dim pProcess As New Process()

                        Dim procstart As New ProcessStartInfo
                        procstart.Verb = "runas"
                        procstart.FileName = "cmd.exe"
                        procstart.Arguments = "/c " & cmdWin
                        procstart.CreateNoWindow = True
                        procstart.WindowStyle = ProcessWindowStyle.Hidden
                        procstart.UseShellExecute = False
                        procstart.RedirectStandardError = True
                        procstart.RedirectStandardInput = True
                        procstart.RedirectStandardOutput = True
                        pProcess.StartInfo = procstart

                        pProcess.Start()
                        Dim myStreamWriter As StreamWriter = pProcess.StandardInput

                        Dim mystreamreader As StreamReader = pProcess.StandardOutput
                        Dim myStreamError As StreamReader = pProcess.StandardError

                        ' Standard output is read to its end before standard error, and lines are
                        ' joined with no separator, so multi-line output shows as a single list
                        ' entry.
                        While mystreamreader.EndOfStream = False
                            stdOutput = stdOutput + mystreamreader.ReadLine()
                        End While

                        While myStreamError.EndOfStream = False
                            errOutput = errOutput + myStreamError.ReadLine()
                        End While

                        myStreamWriter.Close()
                        myStreamError.Close()
                        mystreamreader.Close()

                        pProcess.WaitForExit()
                        Dim exitCode As Integer = pProcess.ExitCode
                        pProcess.Close()

                        ' Only exit code 0 counts as blocked.
                        pRetorno = (exitCode = 0)
                        LstAdd("Codigo Proceso: " & exitCode)
                        WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & strSys & " - " & "Codigo Proceso: " & exitCode)

                        If Not String.IsNullOrEmpty(stdOutput) Then
                            LstAdd(stdOutput)
                            WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & strSys & " - " & stdOutput)
                        End If

                        If Not String.IsNullOrEmpty(errOutput) Then
                            LstAdd(errOutput)
                            WriteErrorLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & errOutput)
                        End If

                    Catch ex As Exception
                        LstAdd("Add to windows firewall - " & ex.Message)
                        WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & strSys & " - " & ex.Message)
                        WriteErrorLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & ex.Message)
                        pRetorno = False
                    End Try

                    If pRetorno Then
                        LstAdd("Windows firewall added address=" & strAddress & " to blocked addresses")
                        WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & strSys & " - " & "Sent " & strAddress & " to Windows firewall.")
                    End If

                Catch ex As Exception
                    LstAdd("Add to windows firewall - " & ex.Message)
                    WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & strSys & " - " & ex.Message)
                    WriteErrorLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & ex.Message)
                    pRetorno = False
                End Try

            End If

        Catch ex As Exception
            pRetorno = False
        End Try

        ' The existing row for the address is found with LIKE; its date is set to UTC now and its
        ' status to 1, or else a new row is added. A repeated ban therefore restarts the address's
        ' timeout. UTC matches the UtcNow comparison in TmrIP_Tick.
        If pRetorno Then
            Try
                Dim r() As DataRow
                r = mVars.dtIp.Select("ip like '" & strAddress & "'", "")
                If r.Count > 0 Then
                    ' Index 1 is the date and index 2 the status, in PrepDatatable's column order.
                    r(0)(1) = DateTime.UtcNow
                    r(0)(2) = 1
                Else
                    Dim inewrow As DataRow = mVars.dtIp.NewRow

                    inewrow(0) = strAddress
                    inewrow(1) = DateTime.UtcNow
                    inewrow(2) = 1
                    mVars.dtIp.Rows.Add(inewrow)
                End If

                WriteIPJson()
            Catch ex As Exception
                WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & strSys & " - " & ex.Message)
            End Try
        End If

        AddToBan = pRetorno
    End Function

    ''' <summary>
    ''' Load calls this before it minimizes the form, so the hiding branch runs only if the form was
    ''' already minimized when it was created.
    ''' </summary>
    Private Sub Inicio_ni()
        NotifyIcon1.Visible = True
        NotifyIcon1.ContextMenu = ContextMenu1

        If (Me.WindowState = FormWindowState.Minimized) Then
            Me.WindowState = FormWindowState.Minimized
            Me.Visible = False
            NotifyIcon1.Visible = True
            Me.ShowInTaskbar = False
        End If
    End Sub

    ''' <summary>
    ''' Restores the form from the tray. On Windows the icon hides while the form is visible, and
    ''' FrmAudit_SizeChanged shows it again on the next minimize.
    ''' </summary>
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles NotifyIcon1.DoubleClick
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal
        ' Mono does not dock a tray icon again once it was hidden, so there the icon stays.
        Me.NotifyIcon1.Visible = Type.GetType("Mono.Runtime") IsNot Nothing
        Me.ShowInTaskbar = True
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem1.Click
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal
        ' Mono does not dock a tray icon again once it was hidden, so there the icon stays.
        Me.NotifyIcon1.Visible = Type.GetType("Mono.Runtime") IsNot Nothing
        Me.ShowInTaskbar = True
    End Sub

    ''' <summary>
    ''' Exits only through ClosingApp's confirmation.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem2.Click
        ClosingApp()
    End Sub

    ''' <summary>
    ''' Minimizing hides both the window and its taskbar button, leaving only the tray icon.
    ''' </summary>
    Private Sub FrmAudit_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        If (Me.WindowState = FormWindowState.Minimized) Then
            Me.WindowState = FormWindowState.Minimized
            Me.ShowInTaskbar = False
            Me.Visible = False
            NotifyIcon1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' No sends the form back to the tray. Yes removes the tray icon so it does not linger, sets
    ''' DoClose so FrmAudit_FormClosing lets the close through, and then ends the message loop.
    ''' </summary>
    Public Sub ClosingApp()
        Dim res As Integer = MessageBox.Show("Desea Cerrar la Aplicacion?", "SQL_Audit", MessageBoxButtons.YesNo)

        If res = DialogResult.No Then
            Me.WindowState = FormWindowState.Minimized
            Me.ShowInTaskbar = False
            Me.Visible = False
            NotifyIcon1.Visible = True
        End If
        If res = DialogResult.Yes Then
            'Cerrar la Aplicacion
            NotifyIcon1.Icon = Nothing
            NotifyIcon1.Visible = False
            NotifyIcon1.Dispose()
            DoClose = True
            Me.Close()
            Application.Exit()
        End If
    End Sub

    Private Sub FrmAudit_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If DoClose = False Then
            e.Cancel = True
            Me.WindowState = FormWindowState.Minimized
            ' ShowInTaskbar comes before Visible here, as in FrmAudit_SizeChanged and ClosingApp: Mono
            ' recreates the window when it changes, and shows it again if it was hidden.
            Me.ShowInTaskbar = False
            Me.Visible = False
            NotifyIcon1.Visible = True
        Else
            ' Reached only when DoClose is True, which only ClosingApp's Yes answer sets.
            NotifyIcon1.Icon = Nothing
            NotifyIcon1.Visible = False
            NotifyIcon1.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Shows the whole selected line in a message box, for lines too long for the list.
    ''' </summary>
    Private Sub LstData_DoubleClick(ByVal sender As Object, e As EventArgs) Handles LstData.DoubleClick
        If LstData.SelectedItem IsNot Nothing Then
            MsgBox(LstData.SelectedItem.ToString)
        End If
    End Sub

    ''' <summary>
    ''' FrmCfg is modal. When mVars.bolSave is set afterwards, counts and history are cleared and
    ''' settings and files are reloaded. PrepDatatable is not rerun, so without IPList.json the
    ''' current dtIp rows stay.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, e As EventArgs) Handles Button1.Click
        Dim f As New FrmCfg

        f.ShowDialog()

        'Si se cambiaron las configuraciones , reiniciar
        If mVars.bolSave Then
            'reiniciar
            mVars.lstAddresses.Clear()
            mVars.lstAddressesHistory.Clear()
            mVars.ReadCFGData()
            ReadListString()
            LstAdd(" - Process Restarted.....")
        End If
    End Sub

    ''' <summary>
    ''' The Static counter survives between ticks, so the check runs every intMinTempList ticks.
    ''' Rows at status 1 whose UTC date plus intMinTempList minutes has passed are set to status 0
    ''' but stay in the table. The watcher handler then counts those addresses again. The whole
    ''' table is saved after each check.
    ''' </summary>
    Private Sub TmrIP_Tick(sender As Object, e As EventArgs) Handles TmrIP.Tick
        Static i As Long
        i = i + 1
        If i < intMinTempList Then Exit Sub
        i = 0

        Try
            For Each row In mVars.dtIp.Rows()
                ' The row cell is an Object compared late-bound, so this comparison does not
                ' depend on the exact numeric type of the status column.
                If row(2) = 1 Then
                    Dim dateEnc As DateTime = row(1)
                    If DateTime.UtcNow > dateEnc.AddMinutes(intMinTempList) Then
                        LstAdd("IP: " & row(0) & " Removed from temp list.")
                        WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - IP: " & row(0) & " Removed from temp list.")
                        row(2) = 0
                    End If
                End If
            Next

            'Actualiza el json de la ip
            If mVars.dtIp.Rows.Count > 0 Then
                WriteIPJson()
            End If

        Catch ex As Exception
            WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a new non-modal FrmData on every click, so several can be open at once.
    ''' </summary>
    Private Sub BtnData_Click(ByVal sender As Object, e As EventArgs) Handles BtnData.Click
        Dim f As New FrmData()
        f.Show()
    End Sub

    ''' <summary>
    ''' Registers a root-folder task, named after the assembly, that starts the executable at logon
    ''' with CurrentDir as its working directory and the highest run level. Registering under an
    ''' existing name updates that task. Failures, for example from missing rights, are only logged.
    ''' </summary>
    Public Sub Create_task()
        'crea una task para iniciar con el logon
        Dim oExePath As String
        oExePath = Application.ExecutablePath

        Dim oTaskName As String
        oTaskName = strNombreTarea

        Dim oTask As Microsoft.Win32.TaskScheduler.TaskDefinition
        oTask = ts.NewTask

        Try
            Dim bt As New Microsoft.Win32.TaskScheduler.BootTrigger
            bt.Delay = TimeSpan.FromMinutes(5)

            ' Task registration information.
            Dim l As New Microsoft.Win32.TaskScheduler.LogonTrigger
            l.Enabled = True
            oTask.RegistrationInfo.Description = "Seguridad para SQL Server."
            oTask.Triggers.Add(l)

            ' Action.
            oTask.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(oExePath, "", CurrentDir))

            'Actions, Settings, Principal
            oTask.Settings.Enabled = True
            oTask.Settings.WakeToRun = True

            ' Nothing gives TimeSpan.Zero here, which the task library treats as no time limit, so
            ' the long-running program is not stopped.
            oTask.Settings.ExecutionTimeLimit = Nothing
            oTask.Settings.StartWhenAvailable = True
            oTask.Settings.AllowDemandStart = True

            'RunLevel:Highest
            oTask.Principal.RunLevel = Microsoft.Win32.TaskScheduler.TaskRunLevel.Highest

            'crea tarea
            ts.RootFolder.RegisterTaskDefinition(oTaskName, oTask)

        Catch ex As Exception
            WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - Create_task - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the root folder holds a task with exactly strNombreTarea as its name.
    ''' Errors are logged and count as not found, which makes Load offer to create the task.
    ''' </summary>
    Public Function List_task() As Boolean
        'lista tareas
        Try
            Dim folder As Microsoft.Win32.TaskScheduler.TaskFolder = ts.GetFolder("\") 'Raiz

            For Each t As Microsoft.Win32.TaskScheduler.Task In folder.Tasks
                If t.Name = strNombreTarea Then
                    List_task = True
                    Exit Function
                End If
            Next
        Catch ex As Exception
            WriteLogFile(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:ffff") & " - List_task - " & ex.Message)
        End Try

        List_task = False
    End Function

End Class
