Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs a test's window work on an STA thread, and answers the modal dialogs that it opens.
Module UiHelper
    Public Sub RunSta(ByVal action As Action)
        Dim failure As Exception = Nothing
        Dim worker As New Thread(Sub()
                                     Try
                                         action()
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                 End Sub)
        worker.SetApartmentState(ApartmentState.STA)
        worker.Start()
        worker.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ' Calls answer with the last open form of type T other than the main window once it is
    ' shown, from inside its modal loop.
    Public Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T))
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim objForm As T = Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) f.Visible AndAlso Not TypeOf f Is frmMain)
                                   If objForm IsNot Nothing Then
                                       timer.Stop()
                                       timer.Dispose()
                                       answer(objForm)
                                   End If
                               End Sub
        timer.Start()
    End Sub

    Public Function IniPath() As String
        Return Get_AppPath2() & "\" & Get_AppExeName2() & ".ini"
    End Function

    ' Points the work table at a new SQLite file made from the schema that ships with the program.
    Public Sub UseNewSqliteTable()
        Dim strDb As String = Path.Combine(Path.GetTempPath(), "shinryo_" & Guid.NewGuid().ToString("N") & ".db")
        WritePrivateProfileString("DB", "Provider", "Mono.Data.Sqlite", IniPath())
        WritePrivateProfileString("DB", "ConnectionString", "Data Source=" & strDb, IniPath())
        Assert.Equal(0, Execute_Query_OleDB(File.ReadAllText(Path.Combine(Get_AppPath2(), "診療行為.sql")), 0))
    End Sub
End Module

' The ORCA stand-in, started on a free loopback port with the sample data, and the program's
' settings pointed at it.
Public Class OrcaStandIn
    Implements IDisposable

    Public Const User As String = "ormaster"
    Public Const Password As String = "ormaster-pw"
    Private ReadOnly objProcess As Process

    Public Sub New()
        Dim objPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objPort.Start()
        Dim intPort As Integer = CType(objPort.LocalEndpoint, Net.IPEndPoint).Port
        objPort.Stop()
        Dim strBin As String = Path.GetDirectoryName(GetType(OrcaStandIn).Assembly.Location)
        objProcess = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} {2} {3} ""{4}""",
            Path.Combine(strBin, "OrcaServer.exe"), intPort, User, Password, Path.Combine(strBin, "sample.xml"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        objProcess.StandardOutput.ReadLine()
        strORCA_HOST = "127.0.0.1" : strORCA_PORT = intPort.ToString
        strORCA_USER = User : strORCA_PASSWD = Password
        intWebORCA = 0
        Put_Sys_ORCAAPI()
        Put_Sys_ORCAAPI_Cloud()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not objProcess.HasExited Then objProcess.Kill()
        objProcess.WaitForExit()
    End Sub
End Class
