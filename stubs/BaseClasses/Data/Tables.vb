' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' The table objects: they hold the TableDefinition parsed from the XML definition and build the
' SQL of every query (see SqlBuilder); the adapter (DataAdapter) runs it. Page indexes are zero
' based; a page size of 0 or less means "all rows".
Imports System.Collections
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Reflection

Namespace BaseClasses.Data

    <Serializable()> _
    Public MustInherit Class BaseTable
        Implements ITable

        Public Const MIN_PAGE_NUMBER As Integer = 0
        Public Const MIN_BATCH_SIZE As Integer = 1
        Public Const MAX_BATCH_SIZE As Integer = 10000

        Private _innerFilter As BaseFilter

        Public Property TableDefinition() As TableDefinition
        Public Property ConnectionName() As String
        Public Property ApplicationName() As String
        Public Property RecordClassName() As String
        Public Property DataAdapter() As BaseDataAdapter

        ''' <summary>A filter ANDed into every query of the table.</summary>
        Public Overridable Property InnerFilter() As BaseFilter
            Get
                Return _innerFilter
            End Get
            Set(ByVal value As BaseFilter)
                _innerFilter = value
            End Set
        End Property

#Region "SQL"

        Friend Function NewBuilder() As SqlBuilder
            Return New SqlBuilder(TableDefinition, Me.InnerFilter)
        End Function

        Private Function Adapter() As BaseDataAdapter
            If DataAdapter Is Nothing Then Throw New InvalidOperationException("The table " & TableDefinition.TableName & " has no data adapter.")
            If String.IsNullOrEmpty(DataAdapter.ConnectionName) Then DataAdapter.ConnectionName = ConnectionName
            Return DataAdapter
        End Function

        Friend Function Query(ByVal b As SqlBuilder, ByVal sql As String) As List(Of Object())
            Return Adapter().Query(sql, b.Parameters)
        End Function

        Friend Function Execute(ByVal b As SqlBuilder, ByVal sql As String, ByRef lastInsertId As Long) As Integer
            Return Adapter().Execute(sql, b.Parameters, lastInsertId)
        End Function

        Private Function SelectList(ByVal b As SqlBuilder) As String
            Dim parts As New List(Of String)
            For Each col As BaseColumn In TableDefinition.ColumnList
                parts.Add(b.ColumnExpression(col, Nothing))
            Next
            Return String.Join(", ", parts.ToArray())
        End Function

        ''' <summary>WHERE condition "key columns = key values" for a key of this table.</summary>
        Friend Function KeyCondition(ByVal b As SqlBuilder, ByVal key As KeyValue) As String
            Dim pk As BaseKey = TableDefinition.PrimaryKey
            If pk Is Nothing Then Throw New InvalidOperationException("The table " & TableDefinition.TableName & " has no primary key.")
            If key Is Nothing Then Throw New ArgumentNullException("key")
            Dim parts As New List(Of String)
            For Each col As BaseColumn In pk.Columns
                Dim v As String = key.Find(col)
                If v Is Nothing OrElse v = "" Then Throw New ArgumentException("The key " & key.ToXmlString() & " gives no value for " & col.UniqueName & ".")
                parts.Add(b.ColumnExpression(col, Nothing) & " = " & b.AddParameter(SqlBuilder.ToDbValue(col, v)))
            Next
            Return String.Join(" AND ", parts.ToArray())
        End Function

        Private Function LoadRecords(ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ArrayList
            Dim b As SqlBuilder = NewBuilder()
            Dim sql As String = "SELECT " & SelectList(b) & " FROM " & b.FromClause() & b.WhereClause(filter, Me.InnerFilter) & b.OrderByClause(orderBy) & b.PagingClause(pageIndex, pageSize)
            Dim list As New ArrayList()
            For Each row As Object() In Query(b, sql)
                Dim rec As BaseRecord = NewRecordObject()
                rec.Load(row)
                list.Add(rec)
            Next
            Return list
        End Function

        ''' <summary>Re-reads the row of key (Nothing when there is none).</summary>
        Friend Function LoadRow(ByVal key As KeyValue) As Object()
            Dim b As SqlBuilder = NewBuilder()
            Dim sql As String = "SELECT " & SelectList(b) & " FROM " & b.FromClause() & " WHERE " & KeyCondition(b, key)
            Dim rows As List(Of Object()) = Query(b, sql)
            If rows.Count = 0 Then Return Nothing
            Return rows(0)
        End Function

#End Region

        Public Function GetRecordList(ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ArrayList Implements ITable.GetRecordList
            Return LoadRecords(filter, orderBy, pageIndex, pageSize)
        End Function

        Public Function GetRecordList(ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRows As Integer) As ArrayList Implements ITable.GetRecordList
            totalRows = GetRecordListCount(filter, orderBy)
            Return LoadRecords(filter, orderBy, pageIndex, pageSize)
        End Function

        Public Function GetRecordListCount(ByVal filter As BaseFilter, ByVal orderBy As OrderBy) As Integer
            Dim b As SqlBuilder = NewBuilder()
            Dim rows As List(Of Object()) = Query(b, "SELECT COUNT(*) FROM " & b.FromClause() & b.WhereClause(filter, Me.InnerFilter))
            Return Convert.ToInt32(rows(0)(0))
        End Function

        ''' <summary>The (raw) values of the selected column for one page; NULLs are left out.</summary>
        Public Function GetColumnValues(ByVal selection As SqlBuilderColumnSelection, ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String()
            Dim b As SqlBuilder = NewBuilder()
            Dim col As BaseColumn = selection.Columns(0)
            Dim e As String = b.ColumnExpression(col, Nothing)
            Dim order As String = ""
            If orderBy IsNot Nothing AndAlso orderBy.Items.Count > 0 Then
                order = b.OrderByClause(orderBy)
            ElseIf Not selection.IsDistinct Then
                order = b.OrderByClause(Nothing)
            Else
                order = " ORDER BY " & e
            End If
            Dim sql As String = "SELECT " & If(selection.IsDistinct, "DISTINCT ", "") & e & " FROM " & b.FromClause() & _
                b.WhereClause(filter, Me.InnerFilter) & order & b.PagingClause(pageIndex, pageSize)
            Dim values As New List(Of String)
            For Each row As Object() In Query(b, sql)
                If row(0) Is Nothing Then Continue For
                values.Add(ColumnValue.ToRawString(col.FromRaw(row(0))))
            Next
            Return values.ToArray()
        End Function

        ''' <summary>SUM / COUNT of the selected column over the matching rows, as invariant text.</summary>
        Public Function GetColumnStatistics(ByVal selection As SqlBuilderColumnSelection, ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
            Dim b As SqlBuilder = NewBuilder()
            Dim parts As New List(Of String)
            For i As Integer = 0 To selection.Columns.Count - 1
                Dim e As String = b.ColumnExpression(selection.Columns(i), Nothing)
                Select Case selection.Operations(i)
                    Case SqlBuilderColumnOperation.OperationType.SUM : parts.Add("SUM(" & e & ")")
                    Case SqlBuilderColumnOperation.OperationType.COUNT : parts.Add("COUNT(" & e & ")")
                    Case Else : parts.Add(e)
                End Select
            Next
            Dim rows As List(Of Object()) = Query(b, "SELECT " & String.Join(", ", parts.ToArray()) & " FROM " & b.FromClause() & b.WhereClause(filter, Me.InnerFilter))
            If rows.Count = 0 OrElse rows(0)(0) Is Nothing Then Return ""
            Return ColumnValue.ToRawString(rows(0)(0))
        End Function

        ''' <summary>One DataColumn per table column (or per given column), one row per record.</summary>
        Public Function CreateDataTable(ByVal records As BaseRecord(), ByVal columns As BaseColumn()) As System.Data.DataTable
            If columns Is Nothing Then columns = TableDefinition.Columns
            Dim dt As New System.Data.DataTable(TableDefinition.TableName)
            For Each col As BaseColumn In columns
                Dim name As String = col.Name
                If dt.Columns.Contains(name) Then name = col.UniqueName
                Dim t As Type = GetType(String)
                If TypeOf col Is NumberColumn Then t = GetType(Decimal)
                If TypeOf col Is DateColumn Then t = GetType(DateTime)
                If TypeOf col Is ImageColumn Then t = GetType(Byte())
                dt.Columns.Add(name, t)
            Next
            If records IsNot Nothing Then
                For Each rec As BaseRecord In records
                    Dim row As System.Data.DataRow = dt.NewRow()
                    For i As Integer = 0 To columns.Length - 1
                        Dim v As Object = rec.GetValue(columns(i)).Raw
                        row(i) = If(v Is Nothing, CObj(DBNull.Value), v)
                    Next
                    dt.Rows.Add(row)
                Next
            End If
            Return dt
        End Function

        ''' <summary>The matching rows as XML (DataTable.WriteXml).</summary>
        Public Function ExportRecordData(ByVal filter As BaseFilter) As String
            Dim recs As ArrayList = LoadRecords(filter, Nothing, 0, 0)
            Dim dt As System.Data.DataTable = CreateDataTable(CType(recs.ToArray(GetType(BaseRecord)), BaseRecord()), Nothing)
            Using w As New IO.StringWriter(CultureInfo.InvariantCulture)
                dt.WriteXml(w)
                Return w.ToString()
            End Using
        End Function

        Public Sub DeleteRecordList(ByVal filter As BaseFilter)
            If TableDefinition.Type <> TableDefinition.TableTypes.Table Then Throw New NotSupportedException("Rows of " & TableDefinition.TableName & " cannot be deleted.")
            Dim b As SqlBuilder = NewBuilder()
            Execute(b, "DELETE FROM " & b.FromClause() & b.WhereClause(filter, Me.InnerFilter), 0)
        End Sub

        Public Sub DeleteOneRecord(ByVal key As KeyValue)
            If TableDefinition.Type <> TableDefinition.TableTypes.Table Then Throw New NotSupportedException("Rows of " & TableDefinition.TableName & " cannot be deleted.")
            Dim b As SqlBuilder = NewBuilder()
            Execute(b, "DELETE FROM " & b.FromClause() & " WHERE " & KeyCondition(b, key), 0)
        End Sub

        ''' <summary>The record with this key (XML key or the plain key text).</summary>
        Public Function GetRecordData(ByVal id As String, ByVal bMutable As Boolean) As IRecord
            If TableDefinition.PrimaryKey Is Nothing Then Throw New InvalidOperationException("The table " & TableDefinition.TableName & " has no primary key.")
            Return GetRecordData(TableDefinition.PrimaryKey.ParseValue(id), bMutable)
        End Function

        Public Function GetRecordData(ByVal id As KeyValue, ByVal bMutable As Boolean) As IRecord
            Dim row As Object() = LoadRow(id)
            If row Is Nothing Then Throw New ApplicationException("No record of " & TableDefinition.TableName & " has the key " & id.ToString() & ".")
            Dim rec As BaseRecord = NewRecordObject()
            rec.Load(row)
            Return rec
        End Function

        Public Function CreateRecord() As IRecord
            Return NewRecordObject()
        End Function

        Public Function CreateRecord(ByVal tempId As String) As IRecord
            Return NewRecordObject()
        End Function

        Friend Function NewRecordObject() As BaseRecord
            Dim t As Type = ResolveType(RecordClassName)
            If t Is Nothing Then Throw New TypeLoadException("Record class " & RecordClassName & " not found.")
            Return CType(Activator.CreateInstance(t, True), BaseRecord)
        End Function

#Region "Instances by name"

        Private Shared ReadOnly _types As New Dictionary(Of String, Type)(StringComparer.Ordinal)

        ''' <summary>The type named "Namespace.Type, Assembly", looked up by its full name in every
        ''' loaded assembly (the assembly part is not relied on).</summary>
        Friend Shared Function ResolveType(ByVal qualifiedName As String) As Type
            If String.IsNullOrEmpty(qualifiedName) Then Return Nothing
            SyncLock _types
                Dim t As Type = Nothing
                If _types.TryGetValue(qualifiedName, t) Then Return t
                Dim fullName As String = qualifiedName.Split(","c)(0).Trim()
                Try
                    t = Type.GetType(qualifiedName, False)
                Catch ex As Exception
                    t = Nothing
                End Try
                If t Is Nothing Then
                    For Each a As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                        Try
                            t = a.GetType(fullName, False)
                        Catch ex As Exception
                            t = Nothing
                        End Try
                        If t IsNot Nothing Then Exit For
                    Next
                End If
                If t IsNot Nothing Then _types(qualifiedName) = t
                Return t
            End SyncLock
        End Function

        ''' <summary>The singleton (Shared "Instance" field) of the table class named tableClassName;
        ''' Nothing when that is no table class (the name may come from a request).</summary>
        Public Shared Function CreateInstance(ByVal tableClassName As String) As BaseTable
            Dim t As Type = ResolveType(tableClassName)
            If t Is Nothing OrElse Not GetType(BaseTable).IsAssignableFrom(t) Then Return Nothing
            Dim f As FieldInfo = t.GetField("Instance", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy)
            If f IsNot Nothing Then Return TryCast(f.GetValue(Nothing), BaseTable)
            Dim p As PropertyInfo = t.GetProperty("Instance", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy)
            If p IsNot Nothing Then Return TryCast(p.GetValue(Nothing, Nothing), BaseTable)
            Return TryCast(Activator.CreateInstance(t, True), BaseTable)
        End Function

#End Region
    End Class

    <Serializable()> _
    Public Class PrimaryKeyTable
        Inherits BaseTable
        Public Sub New()
        End Sub
    End Class

    <Serializable()> _
    Public Class KeylessTable
        Inherits BaseTable
        Public Sub New()
        End Sub
    End Class

    <Serializable()> _
    Public Class VirtualTable
        Inherits BaseTable
        Public Sub New()
        End Sub
    End Class

End Namespace
