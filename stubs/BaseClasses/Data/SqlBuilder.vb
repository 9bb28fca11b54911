' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Builds the SQL of one statement against a table or virtual table: FROM clause (a virtual table
' lists its source tables under their aliases; the join conditions come from its InnerFilter),
' column references, and the parameter list (values are always parameters).
Imports System.Collections.Generic
Imports System.Globalization

Namespace BaseClasses.Data

    Friend Class SqlBuilder

        Friend ReadOnly Parameters As New List(Of KeyValuePair(Of String, Object))
        Private ReadOnly _table As TableDefinition
        ''' <summary>alias → database table, in FROM order (virtual tables only).</summary>
        Private ReadOnly _aliases As New List(Of KeyValuePair(Of String, String))

        Friend Sub New(ByVal table As TableDefinition, ByVal innerFilter As BaseFilter)
            _table = table
            If table.Type <> TableDefinition.TableTypes.Virtual Then Return
            If table.VirtualFromClauseTable IsNot Nothing AndAlso Not String.IsNullOrEmpty(table.VirtualFromClauseTableAlias) Then
                AddAlias(table.VirtualFromClauseTableAlias, table.VirtualFromClauseTable.TableName)
            End If
            For Each col As BaseColumn In table.ColumnList
                If col.TableAlias <> "" Then AddAlias(col.TableAlias, SourceTableName(col.TableAlias, col.TableClassName))
            Next
            AddJoinAliases(innerFilter)
        End Sub

        Private Sub AddJoinAliases(ByVal f As BaseFilter)
            If TypeOf f Is CompoundFilter Then
                For Each child As BaseFilter In CType(f, CompoundFilter).Filters
                    AddJoinAliases(child)
                Next
            ElseIf TypeOf f Is ColumnJoinFilter Then
                For Each a As String In CType(f, ColumnJoinFilter).Aliases
                    If a <> "" Then AddAlias(a, SourceTableName(a, ""))
                Next
            End If
        End Sub

        Private Function SourceTableName(ByVal aliasName As String, ByVal tableClassName As String) As String
            Dim name As String = Nothing
            If _table.QueryAliases.TryGetValue(aliasName, name) AndAlso Not String.Equals(name, _table.TableName, StringComparison.OrdinalIgnoreCase) Then Return name
            If tableClassName <> "" Then
                Dim t As BaseTable = BaseTable.CreateInstance(tableClassName)
                If t IsNot Nothing Then Return t.TableDefinition.TableName
            End If
            Return aliasName
        End Function

        Private Sub AddAlias(ByVal aliasName As String, ByVal tableName As String)
            For Each a As KeyValuePair(Of String, String) In _aliases
                If String.Equals(a.Key, aliasName, StringComparison.OrdinalIgnoreCase) Then Return
            Next
            _aliases.Add(New KeyValuePair(Of String, String)(aliasName, tableName))
        End Sub

        Friend Shared Function Quote(ByVal name As String) As String
            Return "[" & name.Replace("]", "]]") & "]"
        End Function

        Friend Function FromClause() As String
            If _aliases.Count = 0 Then Return Quote(_table.TableName)
            Dim parts As New List(Of String)
            For Each a As KeyValuePair(Of String, String) In _aliases
                parts.Add(Quote(a.Value) & " AS " & Quote(a.Key))
            Next
            Return String.Join(", ", parts.ToArray())
        End Function

        Friend Function AddParameter(ByVal value As Object) As String
            Dim name As String = "@p" & Parameters.Count
            Parameters.Add(New KeyValuePair(Of String, Object)(name, value))
            Return name
        End Function

        ''' <summary>The SQL reference to col in this statement (aliasName overrides the column's alias).</summary>
        Friend Function ColumnExpression(ByVal col As BaseColumn, ByVal aliasName As String) As String
            If Not String.IsNullOrEmpty(aliasName) Then Return Quote(aliasName) & "." & Quote(col.Name)
            If _aliases.Count = 0 Then Return Quote(col.Name)
            If col.TableAlias <> "" Then Return Quote(col.TableAlias) & "." & Quote(col.Name)
            ' A column of a real table used in a query of a virtual table: find the alias of its table.
            Dim tableName As String = If(col.Table IsNot Nothing, col.Table.TableName, "")
            For Each c As BaseColumn In _table.ColumnList
                If c.TableAlias <> "" AndAlso String.Equals(c.Name, col.Name, StringComparison.OrdinalIgnoreCase) AndAlso _
                   String.Equals(AliasTable(c.TableAlias), tableName, StringComparison.OrdinalIgnoreCase) Then Return Quote(c.TableAlias) & "." & Quote(col.Name)
            Next
            For Each a As KeyValuePair(Of String, String) In _aliases
                If String.Equals(a.Value, tableName, StringComparison.OrdinalIgnoreCase) Then Return Quote(a.Key) & "." & Quote(col.Name)
            Next
            Return Quote(col.Name)
        End Function

        Private Function AliasTable(ByVal aliasName As String) As String
            For Each a As KeyValuePair(Of String, String) In _aliases
                If String.Equals(a.Key, aliasName, StringComparison.OrdinalIgnoreCase) Then Return a.Value
            Next
            Return ""
        End Function

        ''' <summary>WHERE text for the filter and the table's inner filter ("" for none).</summary>
        Friend Function WhereClause(ByVal filter As BaseFilter, ByVal innerFilter As BaseFilter) As String
            Dim parts As New List(Of String)
            For Each f As BaseFilter In New BaseFilter() {innerFilter, filter}
                If f Is Nothing Then Continue For
                Dim s As String = f.ToSql(Me)
                If s <> "" Then parts.Add("(" & s & ")")
            Next
            If parts.Count = 0 Then Return ""
            Return " WHERE " & String.Join(" AND ", parts.ToArray())
        End Function

        ''' <summary>ORDER BY text; key columns are added last so that paging is stable.</summary>
        Friend Function OrderByClause(ByVal orderBy As OrderBy) As String
            Dim parts As New List(Of String)
            Dim used As New List(Of String)
            If orderBy IsNot Nothing Then
                For Each i As OrderByItem In orderBy.Items
                    Dim e As String = ColumnExpression(i.Column, Nothing)
                    used.Add(e)
                    parts.Add(e & If(i.Direction = OrderByItem.OrderDir.Desc, " DESC", " ASC"))
                Next
            End If
            If _table.PrimaryKey IsNot Nothing Then
                For Each c As BaseColumn In _table.PrimaryKey.Columns
                    Dim e As String = ColumnExpression(c, Nothing)
                    If Not used.Contains(e) Then parts.Add(e & " ASC")
                Next
            End If
            If parts.Count = 0 Then Return ""
            Return " ORDER BY " & String.Join(", ", parts.ToArray())
        End Function

        Friend Function PagingClause(ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
            If pageSize <= 0 Then Return ""
            Return " LIMIT " & AddParameter(CLng(pageSize)) & " OFFSET " & AddParameter(CLng(Math.Max(pageIndex, 0)) * pageSize)
        End Function

        ''' <summary>A raw (invariant) value string as the typed parameter value for col.</summary>
        Friend Shared Function ToDbValue(ByVal col As BaseColumn, ByVal value As String) As Object
            If value Is Nothing Then Return Nothing
            If TypeOf col Is NumberColumn OrElse TypeOf col Is DateColumn Then
                Try
                    Return ToDbObject(col.FromRaw(value))
                Catch ex As FormatException
                    Try
                        Return ToDbObject(col.ParseText(value))
                    Catch ex2 As FormatException
                        Return value
                    End Try
                End Try
            End If
            Return value
        End Function

        ''' <summary>A stored field value as it is written to the database.</summary>
        Friend Shared Function ToDbObject(ByVal v As Object) As Object
            If TypeOf v Is DateTime Then Return CDate(v).ToString(DateColumn.RawFormat, CultureInfo.InvariantCulture)
            Return v
        End Function
    End Class

End Namespace
