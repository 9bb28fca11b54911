' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Connections and transactions. One scope per HTTP request (kept in HttpContext.Items) or, outside
' the web, per thread. StartTransaction/EndTransaction nest (reference count). Inside a scope every
' command runs on the scope's connection and transaction (begun at the first command, and again
' after a commit or rollback); CommitTransaction / RollBackTransaction end the current transaction;
' when the outermost EndTransaction runs, a transaction still open is rolled back and the
' connection closed. Outside any scope each command opens its own connection (autocommit).
' BaseClasses.[Global] closes a scope left open at the end of a request.
' Connection strings: ConfigurationManager.ConnectionStrings(name); "|DataDirectory|" and a leading
' "~/" in the Data Source are resolved to the web application's App_Data folder / root.

Namespace BaseClasses.Utils

    Public Class DbUtils

        Private Const ScopeKey As String = "BaseClasses.Utils.DbUtils.Scope"

        <ThreadStatic()> Private Shared _threadScope As Scope

        Private Class Scope
            Public Depth As Integer
            Public ReadOnly Connections As New Dictionary(Of String, SqliteConnection)(StringComparer.OrdinalIgnoreCase)
            Public ReadOnly Transactions As New Dictionary(Of String, SqliteTransaction)(StringComparer.OrdinalIgnoreCase)
        End Class

        Private Shared Function CurrentScope(ByVal create As Boolean) As Scope
            Dim ctx As HttpContext = HttpContext.Current
            If ctx IsNot Nothing Then
                Dim s As Scope = TryCast(ctx.Items(ScopeKey), Scope)
                If s Is Nothing AndAlso create Then
                    s = New Scope()
                    ctx.Items(ScopeKey) = s
                End If
                Return s
            End If
            If _threadScope Is Nothing AndAlso create Then _threadScope = New Scope()
            Return _threadScope
        End Function

        Private Shared Sub ClearScope()
            Dim ctx As HttpContext = HttpContext.Current
            If ctx IsNot Nothing Then
                ctx.Items.Remove(ScopeKey)
            Else
                _threadScope = Nothing
            End If
        End Sub

        Public Shared Sub StartTransaction()
            CurrentScope(True).Depth += 1
        End Sub

        Public Shared Sub CommitTransaction()
            Dim s As Scope = CurrentScope(False)
            If s Is Nothing Then Return
            For Each tx As SqliteTransaction In s.Transactions.Values
                tx.Commit()
                tx.Dispose()
            Next
            s.Transactions.Clear()
        End Sub

        Public Shared Sub RollBackTransaction()
            Dim s As Scope = CurrentScope(False)
            If s Is Nothing Then Return
            For Each tx As SqliteTransaction In s.Transactions.Values
                Try
                    tx.Rollback()
                Catch ex As Exception
                End Try
                tx.Dispose()
            Next
            s.Transactions.Clear()
        End Sub

        Public Shared Sub EndTransaction()
            Dim s As Scope = CurrentScope(False)
            If s Is Nothing Then Return
            s.Depth -= 1
            If s.Depth <= 0 Then CloseScope(s)
        End Sub

        ''' <summary>Ends whatever scope is still open (end of request).</summary>
        Friend Shared Sub EndAll()
            Dim s As Scope = CurrentScope(False)
            If s IsNot Nothing Then CloseScope(s)
        End Sub

        Private Shared Sub CloseScope(ByVal s As Scope)
            Try
                RollBackTransaction()
            Finally
                For Each c As SqliteConnection In s.Connections.Values
                    c.Dispose()
                Next
                s.Connections.Clear()
                ClearScope()
            End Try
        End Sub

        ''' <summary>Runs action on the connection (and transaction) for connectionName.</summary>
        Friend Shared Sub Run(ByVal connectionName As String, ByVal action As Action(Of SqliteConnection, SqliteTransaction))
            Dim s As Scope = CurrentScope(False)
            If s Is Nothing OrElse s.Depth <= 0 Then
                Using conn As SqliteConnection = OpenConnection(connectionName)
                    action(conn, Nothing)
                End Using
                Return
            End If
            Dim c As SqliteConnection = Nothing
            If Not s.Connections.TryGetValue(connectionName, c) Then
                c = OpenConnection(connectionName)
                s.Connections(connectionName) = c
            End If
            Dim tx As SqliteTransaction = Nothing
            If Not s.Transactions.TryGetValue(connectionName, tx) Then
                tx = c.BeginTransaction()
                s.Transactions(connectionName) = tx
            End If
            action(c, tx)
        End Sub

        Private Shared Function OpenConnection(ByVal connectionName As String) As SqliteConnection
            Dim conn As New SqliteConnection(GetConnectionString(connectionName))
            conn.Open()
            Using cmd As New SqliteCommand("PRAGMA busy_timeout = 15000; PRAGMA foreign_keys = ON;", conn)
                cmd.ExecuteNonQuery()
            End Using
            Return conn
        End Function

        Private Shared ReadOnly _connectionStrings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ' The (resolved) connection string, read once per name.
        Private Shared Function GetConnectionString(ByVal connectionName As String) As String
            SyncLock _connectionStrings
                Dim cs As String = Nothing
                If Not _connectionStrings.TryGetValue(connectionName, cs) Then
                    cs = ReadConnectionString(connectionName)
                    _connectionStrings(connectionName) = cs
                End If
                Return cs
            End SyncLock
        End Function

        Private Shared Function ReadConnectionString(ByVal connectionName As String) As String
            Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(connectionName)
            If settings Is Nothing OrElse settings.ConnectionString Is Nothing Then
                Throw New ConfigurationErrorsException("The connection string """ & connectionName & """ is not configured.")
            End If
            Dim cs As String = settings.ConnectionString
            If cs.Contains("|DataDirectory|") Then
                Dim dir As String = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)
                If String.IsNullOrEmpty(dir) AndAlso HttpRuntime.AppDomainAppPath IsNot Nothing Then dir = IO.Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
                If dir IsNot Nothing Then cs = cs.Replace("|DataDirectory|", dir.TrimEnd("/"c, "\"c) & "/")
            End If
            If cs.Contains("=~/") AndAlso HttpRuntime.AppDomainAppPath IsNot Nothing Then
                cs = cs.Replace("=~/", "=" & HttpRuntime.AppDomainAppPath.TrimEnd("/"c, "\"c) & "/")
            End If
            Return cs
        End Function
    End Class

End Namespace
