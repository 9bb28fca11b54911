' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' The data adapters. Despite their names they run parameterised SQL on SQLite (Mono.Data.Sqlite)
' over the connection string ConfigurationManager.ConnectionStrings(ConnectionName); the SQL is
' built by the tables (BaseTable) from the XML table definitions. Connections and transactions
' are shared per request / thread through BaseClasses.Utils.DbUtils.
Imports System.Collections.Generic
Imports System.Data
Imports BaseClasses.Utils
Imports Mono.Data.Sqlite

Namespace BaseClasses.Data

    ''' <summary>Common base of the adapters: runs SQL on the database named by ConnectionName.</summary>
    <Serializable()> _
    Public MustInherit Class BaseDataAdapter

        Private _connectionName As String = ""

        Public Property ConnectionName() As String
            Get
                Return _connectionName
            End Get
            Set(ByVal value As String)
                _connectionName = value
            End Set
        End Property

        ''' <summary>The adapter describes itself: connection name and SQL execution.</summary>
        Public ReadOnly Property AdapterMetaData() As BaseDataAdapter
            Get
                Return Me
            End Get
        End Property

        Private Shared Sub Bind(ByVal cmd As SqliteCommand, ByVal parameters As List(Of KeyValuePair(Of String, Object)))
            If parameters Is Nothing Then Return
            For Each p As KeyValuePair(Of String, Object) In parameters
                Dim v As Object = p.Value
                If v Is Nothing Then v = DBNull.Value
                If TypeOf v Is DateTime Then v = CDate(v).ToString(DateColumn.RawFormat, Globalization.CultureInfo.InvariantCulture)
                cmd.Parameters.Add(New SqliteParameter(p.Key, v))
            Next
        End Sub

        ''' <summary>Runs a query and returns all rows (values in select order; DBNull → Nothing).</summary>
        Friend Function Query(ByVal sql As String, ByVal parameters As List(Of KeyValuePair(Of String, Object))) As List(Of Object())
            Dim rows As New List(Of Object())
            DbUtils.Run(ConnectionName, Sub(conn As SqliteConnection, tx As SqliteTransaction)
                                            Using cmd As New SqliteCommand(sql, conn, tx)
                                                Bind(cmd, parameters)
                                                Using r As SqliteDataReader = cmd.ExecuteReader()
                                                    While r.Read()
                                                        Dim row(r.FieldCount - 1) As Object
                                                        For i As Integer = 0 To r.FieldCount - 1
                                                            row(i) = ReadValue(r, i)
                                                        Next
                                                        rows.Add(row)
                                                    End While
                                                End Using
                                            End Using
                                        End Sub)
            Return rows
        End Function

        ''' <summary>Runs a statement; returns the rows affected and, for INSERT, the new rowid.</summary>
        Friend Function Execute(ByVal sql As String, ByVal parameters As List(Of KeyValuePair(Of String, Object)), ByRef lastInsertId As Long) As Integer
            Dim n As Integer = 0
            Dim id As Long = 0
            DbUtils.Run(ConnectionName, Sub(conn As SqliteConnection, tx As SqliteTransaction)
                                            Using cmd As New SqliteCommand(sql, conn, tx)
                                                Bind(cmd, parameters)
                                                n = cmd.ExecuteNonQuery()
                                            End Using
                                            Using cmd As New SqliteCommand("SELECT last_insert_rowid()", conn, tx)
                                                id = Convert.ToInt64(cmd.ExecuteScalar())
                                            End Using
                                        End Sub)
            lastInsertId = id
            Return n
        End Function

        ''' <summary>Reads a field without the provider's type conversions (which fail on values
        ''' that do not fit the declared column type).</summary>
        Private Shared Function ReadValue(ByVal r As SqliteDataReader, ByVal i As Integer) As Object
            If r.IsDBNull(i) Then Return Nothing
            Try
                Dim v As Object = r.GetValue(i)
                If TypeOf v Is DBNull Then Return Nothing
                Return v
            Catch ex As Exception
                Return r.GetString(i)
            End Try
        End Function
    End Class

End Namespace

Namespace BaseClasses.Data.SqlProvider

    <Serializable()> _
    Public Class StoredProceduresSQLServerAdapter
        Inherits BaseDataAdapter

        Private _applicationName As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionName As String, ByVal applicationName As String)
            Me.ConnectionName = connectionName
            Me.ApplicationName = applicationName
        End Sub

        Public Property ApplicationName() As String
            Get
                Return _applicationName
            End Get
            Set(ByVal value As String)
                _applicationName = value
            End Set
        End Property
    End Class

    <Serializable()> _
    Public Class DynamicSQLServerAdapter
        Inherits BaseDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionName As String)
            Me.ConnectionName = connectionName
        End Sub
    End Class

End Namespace
