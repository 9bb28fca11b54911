' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Filters and the WhereClause builder. Every filter renders itself as an SQL condition through
' SqlBuilder; values always become parameters, SqlFilter text is kept as given.
Imports System.Collections.Generic

Namespace BaseClasses.Data

    <Serializable()> _
    Public MustInherit Class BaseFilter

        Public Enum ComparisonOperator
            EqualsTo
            Contains
            Starts_With
        End Enum

        ''' <summary>The SQL condition, or "" for none.</summary>
        Friend MustOverride Function ToSql(ByVal b As SqlBuilder) As String

        Friend Shared Function Compare(ByVal b As SqlBuilder, ByVal left As String, ByVal op As ComparisonOperator, ByVal col As BaseColumn, ByVal value As String) As String
            Select Case op
                Case ComparisonOperator.Contains
                    If value IsNot Nothing AndAlso value.Contains("[") Then Return "UPPER(" & left & ") GLOB '*' || " & b.AddParameter(LikeToGlob(value)) & " || '*'"
                    Return left & " LIKE '%' || " & b.AddParameter(If(value, "")) & " || '%'"
                Case ComparisonOperator.Starts_With
                    If value IsNot Nothing AndAlso value.Contains("[") Then Return "UPPER(" & left & ") GLOB " & b.AddParameter(LikeToGlob(value)) & " || '*'"
                    Return left & " LIKE " & b.AddParameter(If(value, "")) & " || '%'"
                Case Else
                    If value Is Nothing Then Return left & " IS NULL"
                    Return left & " = " & b.AddParameter(SqlBuilder.ToDbValue(col, value))
            End Select
        End Function

        ' SQL Server's LIKE takes [...] character classes (the type-ahead searches pass
        ' "[^a-zA-Z0-9]" & text for "a word starting with text"); SQLite's LIKE does not, its GLOB
        ' does. The pattern is upper-cased (GLOB is case-sensitive, LIKE is not) and %, _ become *, ?.
        Private Shared Function LikeToGlob(ByVal value As String) As String
            Dim sb As New System.Text.StringBuilder()
            Dim inClass As Boolean = False
            For Each ch As Char In value.ToUpperInvariant()
                If inClass Then
                    inClass = ch <> "]"c
                    sb.Append(ch)
                ElseIf ch = "["c Then
                    inClass = True
                    sb.Append(ch)
                ElseIf ch = "%"c OrElse ch = "_"c Then
                    sb.Append(If(ch = "%"c, "*", "?"))
                ElseIf ch = "*"c OrElse ch = "?"c Then
                    sb.Append("[").Append(ch).Append("]")
                Else
                    sb.Append(ch)
                End If
            Next
            Return sb.ToString()
        End Function

        Public Shared Function CombineFilters(ByVal op As CompoundFilter.CompoundingOperators, ByVal f1 As BaseFilter, ByVal f2 As BaseFilter) As BaseFilter
            If f1 Is Nothing Then Return f2
            If f2 Is Nothing Then Return f1
            Dim c As New CompoundFilter(op, f1)
            c.AddFilter(f2)
            Return c
        End Function

        Public Shared Function CreateUserIdFilter(ByVal table As IUserTable, ByVal userId As String) As ColumnValueFilter
            Return New ColumnValueFilter(table.UserIdColumn, userId, ComparisonOperator.EqualsTo)
        End Function

        Public Shared Function CreateUserAuthenticationFilter(ByVal table As IUserIdentityTable, ByVal userName As String, ByVal password As String) As BaseFilter
            Dim f As BaseFilter = Nothing
            If userName IsNot Nothing Then f = New ColumnValueFilter(table.UserNameColumn, userName, ComparisonOperator.EqualsTo)
            If password IsNot Nothing Then f = CombineFilters(CompoundFilter.CompoundingOperators.And_Operator, f, New ColumnValueFilter(table.UserPasswordColumn, password, ComparisonOperator.EqualsTo))
            Return f
        End Function
    End Class

    ''' <summary>A raw SQL condition, used verbatim.</summary>
    <Serializable()> _
    Public Class SqlFilter
        Inherits BaseFilter

        Private ReadOnly _sql As String

        Public Sub New(ByVal whereSql As String)
            _sql = whereSql
        End Sub

        Friend Overrides Function ToSql(ByVal b As SqlBuilder) As String
            If _sql Is Nothing OrElse _sql.Trim() = "" Then Return ""
            Return _sql
        End Function
    End Class

    <Serializable()> _
    Public Class CompoundFilter
        Inherits BaseFilter

        Public Enum CompoundingOperators
            And_Operator = 0
            [And] = 0
            Or_Operator = 1
        End Enum

        Private ReadOnly _op As CompoundingOperators
        Private ReadOnly _filters As New List(Of BaseFilter)

        Public Sub New()
            Me.New(CompoundingOperators.And_Operator, Nothing)
        End Sub

        Public Sub New(ByVal op As CompoundingOperators, ByVal first As BaseFilter)
            _op = op
            If first IsNot Nothing Then _filters.Add(first)
        End Sub

        Public Sub AddFilter(ByVal f As BaseFilter)
            If f IsNot Nothing Then _filters.Add(f)
        End Sub

        Friend ReadOnly Property Filters() As List(Of BaseFilter)
            Get
                Return _filters
            End Get
        End Property

        Friend Overrides Function ToSql(ByVal b As SqlBuilder) As String
            Dim parts As New List(Of String)
            For Each f As BaseFilter In _filters
                Dim s As String = f.ToSql(b)
                If s <> "" Then parts.Add("(" & s & ")")
            Next
            Return String.Join(If(_op = CompoundingOperators.Or_Operator, " OR ", " AND "), parts.ToArray())
        End Function
    End Class

    ''' <summary>column op value.</summary>
    <Serializable()> _
    Public Class ColumnValueFilter
        Inherits BaseFilter

        Private ReadOnly _col As BaseColumn
        Private ReadOnly _value As String
        Private ReadOnly _op As ComparisonOperator

        Friend Sub New(ByVal col As BaseColumn, ByVal value As String, ByVal op As ComparisonOperator)
            If col Is Nothing Then Throw New ArgumentNullException("col")
            _col = col
            _value = value
            _op = op
        End Sub

        Friend Overrides Function ToSql(ByVal b As SqlBuilder) As String
            Return Compare(b, b.ColumnExpression(_col, Nothing), _op, _col, _value)
        End Function
    End Class

    ''' <summary>leftAlias.leftCol op rightAlias.rightCol (join of the sources of a virtual table).</summary>
    <Serializable()> _
    Public Class ColumnJoinFilter
        Inherits BaseFilter

        Private ReadOnly _left As BaseColumn
        Private ReadOnly _leftAlias As IdentifierAliasInfo
        Private ReadOnly _right As BaseColumn
        Private ReadOnly _rightAlias As IdentifierAliasInfo

        Public Sub New(ByVal leftCol As BaseColumn, ByVal leftAlias As IdentifierAliasInfo, ByVal rightCol As BaseColumn, ByVal rightAlias As IdentifierAliasInfo, ByVal op As BaseFilter.ComparisonOperator, ByVal flag As Boolean)
            If leftCol Is Nothing OrElse rightCol Is Nothing Then Throw New ArgumentNullException("column")
            _left = leftCol
            _leftAlias = leftAlias
            _right = rightCol
            _rightAlias = rightAlias
        End Sub

        Friend ReadOnly Property Aliases() As String()
            Get
                Return New String() {AliasOf(_left, _leftAlias), AliasOf(_right, _rightAlias)}
            End Get
        End Property

        Private Shared Function AliasOf(ByVal col As BaseColumn, ByVal a As IdentifierAliasInfo) As String
            If a IsNot Nothing AndAlso a.AliasName <> "" Then Return a.AliasName
            Return col.TableAlias
        End Function

        Friend Overrides Function ToSql(ByVal b As SqlBuilder) As String
            Return b.ColumnExpression(_left, AliasOf(_left, _leftAlias)) & " = " & b.ColumnExpression(_right, AliasOf(_right, _rightAlias))
        End Function
    End Class

    ''' <summary>column op the value of a request parameter (query string or form) at query time.</summary>
    <Serializable()> _
    Public Class ParameterValueFilter
        Inherits BaseFilter

        Private ReadOnly _col As BaseColumn
        Private ReadOnly _param As String
        Private ReadOnly _op As ComparisonOperator
        Private ReadOnly _alias As IdentifierAliasInfo

        Public Sub New(ByVal col As BaseColumn, ByVal parameterName As String, ByVal op As BaseFilter.ComparisonOperator, ByVal flag As Boolean, ByVal aliasInfo As IdentifierAliasInfo)
            If col Is Nothing Then Throw New ArgumentNullException("col")
            _col = col
            _param = parameterName
            _op = op
            _alias = aliasInfo
        End Sub

        Friend Overrides Function ToSql(ByVal b As SqlBuilder) As String
            Dim value As String = Nothing
            Dim ctx As HttpContext = HttpContext.Current
            If ctx IsNot Nothing Then
                Try
                    value = ctx.Request(_param)
                Catch ex As HttpException
                    value = Nothing
                End Try
            End If
            If value IsNot Nothing AndAlso KeyValue.IsXmlKey(value) Then value = KeyValue.XmlToKey(value).Find(_col)
            If value Is Nothing OrElse value.Trim() = "" Then Return "1 = 0"
            Dim a As String = If(_alias IsNot Nothing AndAlso _alias.AliasName <> "", _alias.AliasName, Nothing)
            Return Compare(b, b.ColumnExpression(_col, a), _op, _col, value)
        End Function
    End Class

    <Serializable()> _
    Public Class IdentifierAliasInfo
        Friend ReadOnly AliasName As String

        Public Sub New(ByVal aliasName As String, ByVal second As Object)
            Me.AliasName = If(aliasName, "")
        End Sub
    End Class

    ''' <summary>Builds the filter of a query from column comparisons and other clauses.</summary>
    <Serializable()> _
    Public Class WhereClause

        Private _filter As BaseFilter
        Private _runQuery As Boolean = True

        Public Sub New()
        End Sub

        Public Sub iAND(ByVal col As BaseColumn, ByVal op As BaseFilter.ComparisonOperator, ByVal value As String)
            _filter = BaseFilter.CombineFilters(CompoundFilter.CompoundingOperators.And_Operator, _filter, New ColumnValueFilter(col, value, op))
        End Sub

        Public Sub iAND(ByVal clause As WhereClause)
            If clause Is Nothing Then Return
            If Not clause.RunQuery Then _runQuery = False
            _filter = BaseFilter.CombineFilters(CompoundFilter.CompoundingOperators.And_Operator, _filter, clause.GetFilter())
        End Sub

        Public Sub iOR(ByVal col As BaseColumn, ByVal op As BaseFilter.ComparisonOperator, ByVal value As String, ByVal flag1 As Boolean, ByVal flag2 As Boolean)
            Dim f As New ColumnValueFilter(col, value, op)
            If _filter Is Nothing Then
                _filter = f
            Else
                Dim c As New CompoundFilter(CompoundFilter.CompoundingOperators.Or_Operator, _filter)
                c.AddFilter(f)
                _filter = c
            End If
        End Sub

        ''' <summary>The filter; Nothing when no condition was added. A clause that must not run
        ''' (RunQuery = False) gives a filter that matches nothing.</summary>
        Public Function GetFilter() As BaseFilter
            If Not _runQuery Then Return New SqlFilter("1 = 0")
            Return _filter
        End Function

        Public Property RunQuery() As Boolean
            Get
                Return _runQuery
            End Get
            Set(ByVal value As Boolean)
                _runQuery = value
            End Set
        End Property
    End Class

End Namespace
