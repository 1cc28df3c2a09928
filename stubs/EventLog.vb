' Stand-in for the Windows event log reader (System.Diagnostics.Eventing.Reader), which Mono lacks;
' built in off Windows only, with just what FrmAudit calls. Each log is a plain file,
' EventLog/<name>.log under the working directory, one record a line:
'   <id> <qualifiers> <description>
' An enabled watcher delivers, on a background thread, each line appended after it was enabled.
Imports System.IO
Imports System.Threading

Namespace Global.System.Diagnostics.Eventing.Reader
    Public Enum PathType
        LogName = 1
    End Enum

    Public Class EventLogQuery
        Friend ReadOnly FilePath As String

        ''' <summary>
        ''' pathType is ignored in this stub, while Windows reads the path as a saved log file when
        ''' it is PathType.FilePath.
        ''' </summary>
        Public Sub New(path As String, pathType As PathType)
            FilePath = IO.Path.GetFullPath(IO.Path.Combine("EventLog", path & ".log"))
        End Sub
    End Class

    Public Class EventRecord
        Public ReadOnly Property Id As Integer
        ''' <summary>
        ''' Always set here; Windows gives null where a record has no qualifiers.
        ''' </summary>
        Public ReadOnly Property Qualifiers As Integer?
        Public ReadOnly Property TimeCreated As DateTime?
        Private ReadOnly strDescription As String

        Friend Sub New(line As String)
            Dim parts As String() = line.Split({" "c}, 3)
            Id = CInt(parts(0))
            Qualifiers = CInt(parts(1))
            ' TimeCreated is when the watcher reads the line, unlike Windows, which gives the time
            ' the record was written.
            TimeCreated = DateTime.Now
            strDescription = parts(2)
        End Sub

        Public Function FormatDescription() As String
            Return strDescription
        End Function
    End Class

    Public Class EventRecordWrittenEventArgs
        Inherits EventArgs

        Public ReadOnly Property EventRecord As EventRecord

        Friend Sub New(record As EventRecord)
            EventRecord = record
        End Sub
    End Class

    Public Class EventLogWatcher
        Private ReadOnly query As EventLogQuery
        Private bolEnabled As Boolean

        Public Event EventRecordWritten As EventHandler(Of EventRecordWrittenEventArgs)

        Public Sub New(eventQuery As EventLogQuery)
            query = eventQuery
        End Sub

        Public Property Enabled As Boolean
            Get
                Return bolEnabled
            End Get
            Set(value As Boolean)
                If value AndAlso Not bolEnabled Then
                    bolEnabled = True
                    Directory.CreateDirectory(Path.GetDirectoryName(query.FilePath))
                    Dim offset As Long = If(File.Exists(query.FilePath), New FileInfo(query.FilePath).Length, 0)
                    Dim t As New Thread(Sub() Watch(offset)) With {.IsBackground = True}
                    t.Start()
                End If
                bolEnabled = value
            End Set
        End Property

        Private Sub Watch(offset As Long)
            While bolEnabled
                If File.Exists(query.FilePath) Then
                    Using fs As New FileStream(query.FilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        Dim data(CInt(Math.Max(fs.Length - offset, 0))) As Byte
                        fs.Seek(offset, SeekOrigin.Begin)
                        ' Only whole lines are taken; a line still being written waits for its end.
                        Dim complete As Integer = Array.LastIndexOf(data, CByte(10), fs.Read(data, 0, data.Length - 1)) + 1
                        offset += complete
                        For Each line In Text.Encoding.UTF8.GetString(data, 0, complete).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                            Dim record As EventRecord
                            Try
                                record = New EventRecord(line)
                            Catch ex As Exception
                                Continue For ' not a record
                            End Try
                            RaiseEvent EventRecordWritten(Me, New EventRecordWrittenEventArgs(record))
                        Next
                    End Using
                End If
                Thread.Sleep(200)
            End While
        End Sub
    End Class
End Namespace
