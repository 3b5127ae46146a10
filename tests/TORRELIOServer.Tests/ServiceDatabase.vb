Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports TORRELIOServer

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One SQL Server stand-in for all service tests, in-process on a free port; the registry value
''' HKLM\SOFTWARE\HMSSERVER\ConnectionString points the service at it and is restored at the end.
''' </summary>
Public Class ServiceDatabase
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "obdetro-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Server As SqlServerStandIn.TdsServer
    Private Count As Integer
    Private ReadOnly SavedConnectionString As Object = Registry.LocalMachine.CreateSubKey("SOFTWARE\HMSSERVER").GetValue("ConnectionString")

    Public Sub New()
        Server = New SqlServerStandIn.TdsServer(Path.Combine(Folder, "data"), "TESTS", "Pw12345!", 0)
        Server.Start()
    End Sub

    ''' <summary>
    ''' Creates a database with the installer's tables and default rows and points the service at it.
    ''' </summary>
    Public Function Create(Optional version As String = "6.2.0") As String
        Count += 1
        Dim name As String = "Db" & Count.ToString
        Dim master As String = "Data Source=127.0.0.1," & Server.Port.ToString & ";User ID=sa;Password=Pw12345!;Encrypt=False"
        Execute(master, "CREATE DATABASE " & name)
        Dim cs As String = master & ";Initial Catalog=" & name
        Dim script As String = InstallerSource()
        For Each m As Match In Regex.Matches(script, "ExecuteNonQuery\(""(CREATE TABLE [^""]+)""\)")
            Execute(cs, m.Groups(1).Value)
        Next
        For Each p As String In {"SyncInterval|0", "PurgeInterval|0", "PurgeTime|12:00", "Version|" & version}
            Execute(cs, "INSERT INTO DatabaseParameters (Parameter, Value) VALUES (@p, @v)", p.Split("|"c)(0), p.Split("|"c)(1))
        Next
        Execute(cs, "INSERT INTO DatabaseParameters (Parameter, Timestamp) VALUES ('DatabaseLastChange', @p)", Date.Now)
        Execute(cs, "INSERT INTO SMTPServerConfig (ServerName, Port, RequiresAuthentication, EnableSSL) VALUES ('', '587', 0, 0)")
        Registry.LocalMachine.CreateSubKey("SOFTWARE\HMSSERVER").SetValue("ConnectionString", cs)
        Return cs
    End Function

    ''' <summary>The installer's source (SQL_Operations.cs), whose statements make the test databases.</summary>
    Public Shared Function InstallerSource() As String
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(root, "TORRELIO.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return File.ReadAllText(Path.Combine(root, "004_TelviVan", "src", "TelviVan", "SQL_Operations.cs"))
    End Function

    Public Shared Sub Execute(cs As String, sql As String, ParamArray values() As Object)
        Using c As New SqlConnection(cs), cmd As New SqlCommand(sql, c)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@" & "pv"(i), values(i))
            Next
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Scalar(sql As String) As String
        Using c As New SqlConnection(LoadConnectionString()), cmd As New SqlCommand(sql, c)
            c.Open()
            Return Convert.ToString(cmd.ExecuteScalar()).Trim
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
        If SavedConnectionString IsNot Nothing Then Registry.LocalMachine.CreateSubKey("SOFTWARE\HMSSERVER").SetValue("ConnectionString", SavedConnectionString)
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

<CollectionDefinition("Service")>
Public Class ServiceCollection
    Implements ICollectionFixture(Of ServiceDatabase)
End Class

''' <summary>
''' The service as mono-service runs it: OnStart and OnStop.
''' </summary>
Public Class TestService
    Inherits TORRELIOServer.Main

    Public Sub Start()
        OnStart(New String() {})
    End Sub

    ''' <summary>
    ''' OnStop, then the timers stopped and the command processor left waiting on an event nobody sets.
    ''' </summary>
    Public Sub Halt()
        OnStop()
        ' Twice, since a tick running during the first Stop starts its timer again.
        For pass As Integer = 1 To 2
            For Each t As Timers.Timer In {[Global].SixtySecond, [Global].SQLDBCommandProcessorTimer, [Global].ReconnectTimer}
                If t IsNot Nothing Then t.Stop()
            Next
            Threading.Thread.Sleep(300)
        Next
        [Global].MainQueueEvent = New Threading.AutoResetEvent(False)
    End Sub
End Class
