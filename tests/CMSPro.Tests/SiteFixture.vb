''' <summary>
''' Starts the site as start.sh does, on free ports, over a copy of site/ with a fresh demo
''' database, and stops it when the tests of the "Site" collection are done.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    Private ReadOnly _process As Diagnostics.Process
    Private ReadOnly _copy As String
    Public ReadOnly BaseUrl As String

    Public Sub New()
        Dim root As String = TestDatabase.RepositoryRoot
        _copy = Path.Combine(Path.GetTempPath(), "cmspro-site-" & Guid.NewGuid().ToString("N"))
        TestDatabase.Run("cp", String.Format("-r '{0}/site' '{1}' && rm -f '{1}/App_Data/CMSPro.db'", root, _copy))
        TestDatabase.CreateDemoDatabase(DatabaseFile)
        Dim port As Integer = FreePort()
        BaseUrl = "http://127.0.0.1:" & port & "/"
        Dim info As New Diagnostics.ProcessStartInfo("bash", "'" & Path.Combine(root, "start.sh") & "'")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.EnvironmentVariables("SITE") = _copy
        info.EnvironmentVariables("PORT") = port.ToString()
        info.EnvironmentVariables("FCGI_PORT") = FreePort().ToString()
        info.EnvironmentVariables("SKIP_BUILD") = "1"
        _process = Diagnostics.Process.Start(info)
        _process.BeginOutputReadLine()
        _process.BeginErrorReadLine()
        ' The first request compiles the markup, so allow for a slow start.
        Dim deadline As DateTime = DateTime.Now.AddSeconds(90)
        Do
            Threading.Thread.Sleep(500)
            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(BaseUrl & "Default.aspx"), HttpWebRequest)
                request.Timeout = 60000
                Using response As WebResponse = request.GetResponse()
                    Exit Do
                End Using
            Catch ex As WebException
                If ex.Response IsNot Nothing Then Exit Do
                If DateTime.Now > deadline Then Throw New Exception("The site did not start at " & BaseUrl, ex)
            End Try
        Loop
    End Sub

    Public ReadOnly Property DatabaseFile As String
        Get
            Return Path.Combine(_copy, "App_Data/CMSPro.db")
        End Get
    End Property

    ''' <summary>The first column of the first row of a query on the site's database.</summary>
    Public Function Scalar(ByVal sql As String) As String
        Return TestDatabase.Scalar(DatabaseFile, sql)
    End Function

    Public Function NewSession() As WebSession
        Return New WebSession(BaseUrl)
    End Function

    Private Shared Function FreePort() As Integer
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' TERM lets start.sh stop nginx and the mono server before it ends.
        TestDatabase.Run("kill", "-TERM " & _process.Id & " || true")
        _process.WaitForExit(15000)
        TestDatabase.Run("rm", "-rf '" & _copy & "'")
    End Sub

End Class

<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class
