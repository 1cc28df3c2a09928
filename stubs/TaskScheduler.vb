' Stand-in for the Windows Task Scheduler (Microsoft.Win32.TaskScheduler, from the TaskScheduler
' package, which cannot start under Mono); built in off Windows only, with just what FrmAudit calls.
' A registered task is kept as Tasks/<folder>/<name>.json under the working directory: its
' description, triggers, actions (path, arguments, working directory), settings and principal.
Imports System.IO
Imports Newtonsoft.Json

Namespace Global.Microsoft.Win32.TaskScheduler
    Public Class TaskService
        Public ReadOnly Property RootFolder As New TaskFolder("\")

        Public Function NewTask() As TaskDefinition
            Return New TaskDefinition
        End Function

        Public Function GetFolder(folderName As String) As TaskFolder
            Return New TaskFolder(folderName)
        End Function
    End Class

    Public Class TaskFolder
        Private ReadOnly strDir As String

        Friend Sub New(folderName As String)
            strDir = Path.Combine("Tasks", folderName.Trim("\"c))
        End Sub

        ''' <summary>
        ''' Returns nothing, where the library's RegisterTaskDefinition returns the registered Task.
        ''' </summary>
        Public Sub RegisterTaskDefinition(taskName As String, definition As TaskDefinition)
            Directory.CreateDirectory(strDir)
            File.WriteAllText(Path.Combine(strDir, taskName & ".json"), JsonConvert.SerializeObject(definition, Formatting.Indented, New JsonSerializerSettings With {.TypeNameHandling = TypeNameHandling.Auto}))
        End Sub

        Public ReadOnly Property Tasks As IEnumerable(Of Task)
            Get
                If Not Directory.Exists(strDir) Then Return New Task() {}
                Return Directory.GetFiles(strDir, "*.json").Select(Function(f) New Task With {.Name = Path.GetFileNameWithoutExtension(f)})
            End Get
        End Property
    End Class

    Public Class Task
        Public Property Name As String
    End Class

    Public Class TaskDefinition
        Public ReadOnly Property RegistrationInfo As New RegistrationInfo
        Public ReadOnly Property Triggers As New List(Of Trigger)
        Public ReadOnly Property Actions As New List(Of ExecAction)
        Public ReadOnly Property Settings As New TaskSettings
        Public ReadOnly Property Principal As New TaskPrincipal
    End Class

    Public Class RegistrationInfo
        Public Property Description As String
    End Class

    Public MustInherit Class Trigger
        Public Property Enabled As Boolean = True
    End Class

    Public Class LogonTrigger
        Inherits Trigger
    End Class

    Public Class BootTrigger
        Inherits Trigger
        Public Property Delay As TimeSpan
    End Class

    Public Class ExecAction
        Public ReadOnly Property Path As String
        Public ReadOnly Property Arguments As String
        Public ReadOnly Property WorkingDirectory As String

        Public Sub New(path As String, arguments As String, workingDirectory As String)
            Me.Path = path
            Me.Arguments = arguments
            Me.WorkingDirectory = workingDirectory
        End Sub
    End Class

    Public Class TaskSettings
        ''' <summary>
        ''' Enabled and AllowDemandStart start False and ExecutionTimeLimit at zero in this stub;
        ''' the library's new definitions start True, True and 72 hours.
        ''' </summary>
        Public Property Enabled As Boolean
        Public Property WakeToRun As Boolean
        Public Property ExecutionTimeLimit As TimeSpan
        Public Property StartWhenAvailable As Boolean
        Public Property AllowDemandStart As Boolean
    End Class

    Public Enum TaskRunLevel
        LUA
        Highest
    End Enum

    Public Class TaskPrincipal
        Public Property RunLevel As TaskRunLevel
    End Class
End Namespace
