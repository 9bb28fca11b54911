''' <summary>
''' A fresh copy of the demo database (site/App_Data/CMSPro.sql) for the tests that call the
''' business classes directly: the "DatabaseCMSPro1" connection string of App.config points at
''' |DataDirectory|CMSPro.db, and DataDirectory is set to a new temporary folder.
''' </summary>
Public Class TestDatabase

    Private Shared ReadOnly Gate As New Object()
    Private Shared _folder As String

    Public Shared ReadOnly Property RepositoryRoot As String
        Get
            Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until File.Exists(Path.Combine(dir, "start.sh"))
                dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
            Loop
            Return dir
        End Get
    End Property

    ''' <summary>Creates a database file from CMSPro.sql in folder.</summary>
    Public Shared Sub CreateDemoDatabase(ByVal dbFile As String)
        Dim sql As String = Path.Combine(RepositoryRoot, "site/App_Data/CMSPro.sql")
        Run("sqlite3", String.Format("'{0}' < '{1}'", dbFile, sql))
    End Sub

    ''' <summary>Runs a command through bash and returns its output; fails the test on a non-zero exit.</summary>
    Public Shared Function Run(ByVal command As String, ByVal args As String) As String
        Dim info As New Diagnostics.ProcessStartInfo("bash", "-c """ & command & " " & args.Replace("""", "\""") & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Using p As Diagnostics.Process = Diagnostics.Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception(command & " failed: " & output)
            Return output
        End Using
    End Function

    ''' <summary>Points the business classes at a fresh demo database, once per test run.</summary>
    Public Shared Sub EnsureFresh()
        SyncLock Gate
            If _folder IsNot Nothing Then Return
            _folder = Path.Combine(Path.GetTempPath(), "cmspro-tests-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(_folder)
            CreateDemoDatabase(Path.Combine(_folder, "CMSPro.db"))
            AppDomain.CurrentDomain.SetData("DataDirectory", _folder & "/")
        End SyncLock
    End Sub

    ''' <summary>The first column of the first row of a query on the test database.</summary>
    Public Shared Function Scalar(ByVal dbFile As String, ByVal sql As String) As String
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & dbFile)
            conn.Open()
            Using cmd As Mono.Data.Sqlite.SqliteCommand = conn.CreateCommand()
                cmd.CommandText = sql
                Dim value As Object = cmd.ExecuteScalar()
                If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
                Return value.ToString()
            End Using
        End Using
    End Function

    Public Shared Function Scalar(ByVal sql As String) As String
        EnsureFresh()
        Return Scalar(Path.Combine(_folder, "CMSPro.db"), sql)
    End Function

End Class
