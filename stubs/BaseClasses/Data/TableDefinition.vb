' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Table metadata and the parser of the generated <XMLDefinition> strings.
Imports System.Collections.Generic
Imports System.Xml

Namespace BaseClasses.Data

    <Serializable()> _
    Public Class TableDefinition

        ''' <summary>Kinds of table. The generated GetKeyValue routines each compare with one of
        ''' these; only Table, Virtual and View are given by the XML Type attribute.</summary>
        Public Enum TableTypes
            Table = 0
            Virtual
            View
            Versioned
            STORED_PROC
            SQL_CUSTOM_SELECT
            Query
            Joined
            ImmutableTable
            DatabaseView
            BaseView
            BUSINESSVIEW
        End Enum

        Private ReadOnly _columns As New ColumnList()
        Private _primaryKey As BaseKey
        Friend Type As TableTypes = TableTypes.Table
        Friend TableName As String = ""
        Friend ConcurrencyMethod As String = ""
        ''' <summary>Alias name → database table name, from the QueryDefinition of virtual tables.</summary>
        Friend ReadOnly QueryAliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
        End Sub

        Public Property TableClassName() As String

        Public Property AdapterMetaData() As BaseDataAdapter

        Public ReadOnly Property ColumnList() As ColumnList
            Get
                Return _columns
            End Get
        End Property

        Public ReadOnly Property Columns() As BaseColumn()
            Get
                Return _columns.ToArray()
            End Get
        End Property

        Public ReadOnly Property PrimaryKey() As BaseKey
            Get
                Return _primaryKey
            End Get
        End Property

        Public ReadOnly Property TableType() As TableTypes
            Get
                Return Type
            End Get
        End Property

        Public Property VirtualFromClauseTable() As TableDefinition

        Public Property VirtualFromClauseTableAlias() As String

        Friend Sub SetPrimaryKey(ByVal key As BaseKey)
            _primaryKey = key
        End Sub

        ''' <summary>The column whose foreign key constraint has this name, or Nothing.</summary>
        Friend Function GetByFKName(ByVal fkName As String) As BaseColumn
            For Each c As BaseColumn In _columns
                If String.Equals(c.FKName, fkName, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Return Nothing
        End Function

        ''' <summary>The column with this database name (or unique name), or Nothing.</summary>
        Friend Function GetByName(ByVal name As String) As BaseColumn
            Dim col As BaseColumn = _columns.GetByUniqueName(name)
            If col IsNot Nothing Then Return col
            For Each c As BaseColumn In _columns
                If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>Parses a generated XML table definition.</summary>
    Public Class XmlTableDefinition

        Private ReadOnly _doc As New XmlDocument()

        Public Sub New(ByVal xmlDefinition As String)
            _doc.LoadXml(xmlDefinition)
        End Sub

        Private Function Text(ByVal parent As XmlNode, ByVal name As String) As String
            Dim n As XmlNode = parent.SelectSingleNode(name)
            If n Is Nothing Then Return ""
            Return n.InnerText.Trim()
        End Function

        Private Function Flag(ByVal parent As XmlNode, ByVal name As String) As Boolean
            Return String.Equals(Text(parent, name), "Y", StringComparison.OrdinalIgnoreCase)
        End Function

        Public Sub InitializeTableDefinition(ByVal td As TableDefinition)
            Dim root As XmlElement = _doc.DocumentElement
            Select Case root.GetAttribute("Type").ToUpperInvariant()
                Case "VIRTUAL" : td.Type = TableDefinition.TableTypes.Virtual
                Case "VIEW" : td.Type = TableDefinition.TableTypes.View
                Case Else : td.Type = TableDefinition.TableTypes.Table
            End Select
            td.TableName = Text(root, "TableName")
            td.ConcurrencyMethod = Text(root, "ConcurrencyMethod")
            For Each a As XmlNode In root.SelectNodes("QueryDefinition/TableAliases/Alias")
                td.QueryAliases(Text(a, "AliasName")) = Text(a, "TableName")
            Next

            Dim keyCols As New List(Of BaseColumn)
            Dim virtualKeyCols As New List(Of BaseColumn)
            For Each n As XmlElement In root.SelectNodes("ColumnDefinition/Column")
                Dim col As BaseColumn
                Select Case Text(n, "columnType")
                    Case "Number" : col = New NumberColumn()
                    Case "Very Large String" : col = New ClobColumn()
                    Case "Date" : col = New DateColumn()
                    Case "Image" : col = New ImageColumn()
                    Case "Web Url" : col = New UrlColumn()
                    Case "Email Address" : col = New EmailColumn()
                    Case "Password" : col = New PasswordColumn()
                    Case Else : col = New StringColumn()
                End Select
                col.Table = td
                col.Name = Text(n, "columnName")
                col.Internal = n.GetAttribute("InternalName")
                Integer.TryParse(n.GetAttribute("ColumnNum"), col.ColumnNum)
                col.Default_ = Text(n, "columnDefault")
                col.IsPK = Flag(n, "columnPK")
                col.IsIdentity = Flag(n, "columnIdentity")
                col.IsComputed = Flag(n, "columnComputed")
                col.IsReadOnly = Flag(n, "columnReadOnly")
                col.NoTrim = String.Equals(Text(n, "columnFunction"), "notrim", StringComparison.OrdinalIgnoreCase)
                col.TableAlias = Text(n, "columnTableAliasName")
                col.TableClassName = Text(n, "columnTableClassName")
                Dim fk As XmlNode = n.SelectSingleNode("foreignKey")
                If fk IsNot Nothing Then
                    col.FKName = Text(fk, "columnFKName")
                    col.FKTable = Text(fk, "columnFKTable")
                    col.FKColumn = Text(fk, "columnFKColumn")
                    col.FKColumnDisplay = Text(fk, "columnFKColumnDisplay")
                End If
                td.ColumnList.Add(col)
                If col.IsPK Then keyCols.Add(col)
                If Flag(n, "columnVirtualPK") Then virtualKeyCols.Add(col)
            Next
            If td.Type = TableDefinition.TableTypes.Virtual AndAlso virtualKeyCols.Count > 0 Then keyCols = virtualKeyCols
            If keyCols.Count > 0 Then td.SetPrimaryKey(New BaseKey(td, keyCols))
        End Sub

        Public Function GetConnectionName() As String
            Return Text(_doc.DocumentElement, "ConnectionName")
        End Function
    End Class

    ''' <summary>The primary key of a table.</summary>
    <Serializable()> _
    Public Class BaseKey

        Private ReadOnly _columns As New ColumnList()
        Private ReadOnly _table As TableDefinition

        Friend Sub New(ByVal table As TableDefinition, ByVal cols As IEnumerable(Of BaseColumn))
            _table = table
            For Each c As BaseColumn In cols
                _columns.Add(c)
            Next
        End Sub

        Public ReadOnly Property Columns() As ColumnList
            Get
                Return _columns
            End Get
        End Property

        Public ReadOnly Property IsCompositeKey() As Boolean
            Get
                Return _columns.Count > 1
            End Get
        End Property

        ''' <summary>A key from its XML form, or from its plain text (KeyValue.ToString form: the
        ''' values of the key columns in order, separated by commas).</summary>
        Public Function ParseValue(ByVal s As String) As KeyValue
            If KeyValue.IsXmlKey(s) Then Return KeyValue.XmlToKey(s)
            Dim parts() As String
            If IsCompositeKey Then
                parts = If(s, "").Split(","c)
            Else
                parts = New String() {If(s, "")}
            End If
            If parts.Length <> _columns.Count Then Throw New ArgumentException("""" & s & """ is not a key of " & _table.TableName & ".")
            Dim kv As New KeyValue()
            For i As Integer = 0 To parts.Length - 1
                kv.AddElement(KeyValue.ElementName(_columns(i)), KeyValue.Unescape(parts(i)), _columns(i).Name)
            Next
            Return kv
        End Function
    End Class

End Namespace
