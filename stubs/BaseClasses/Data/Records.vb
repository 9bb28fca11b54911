' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Records: one value per column of the table (positions as in TableDefinition.ColumnList), change
' tracking, insert/update, keys, the concurrency checksum (for ConcurrencyMethod BinaryChecksum: an
' MD5 of the values as loaded), display of foreign keys (the columnFKColumnDisplay value of the
' referenced row) and the redirect-URL expressions PK, FV:<column>, FK:<constraint>.
Imports System.Collections.Generic
Imports System.Globalization

Namespace BaseClasses.Data

    <Serializable()> _
    Public Class BaseRecord
        Implements IRecord

        Private ReadOnly _table As BaseTable
        Private _values() As Object
        Private _changed() As Boolean
        Private _isCreated As Boolean
        Private _loadedKey As KeyValue
        Private _checksum As String

        Protected Sub New(ByVal table As BaseTable)
            If table Is Nothing Then Throw New ArgumentNullException("table")
            _table = table
            Dim n As Integer = table.TableDefinition.ColumnList.Count
            ReDim _values(n - 1)
            ReDim _changed(n - 1)
        End Sub

        Protected Sub New(ByVal record As BaseRecord, ByVal table As BaseTable)
            Me.New(table)
            If record IsNot Nothing Then CopyStateFrom(record)
        End Sub

        Private Sub CopyStateFrom(ByVal record As BaseRecord)
            For i As Integer = 0 To _values.Length - 1
                Dim j As Integer = record.IndexOf(_table.TableDefinition.ColumnList(i))
                If j >= 0 Then
                    _values(i) = record._values(j)
                    _changed(i) = record._changed(j)
                End If
            Next
            _isCreated = record._isCreated
            _loadedKey = record._loadedKey
            _checksum = record._checksum
        End Sub

        Public ReadOnly Property TableAccess() As BaseTable
            Get
                Return _table
            End Get
        End Property

        Private ReadOnly Property Definition() As TableDefinition
            Get
                Return _table.TableDefinition
            End Get
        End Property

        ''' <summary>Position of col in this record's table (by object, unique name, then column name); -1 if none.</summary>
        Friend Function IndexOf(ByVal col As BaseColumn) As Integer
            If col Is Nothing Then Return -1
            Dim list As ColumnList = Definition.ColumnList
            For i As Integer = 0 To list.Count - 1
                If list(i) Is col Then Return i
            Next
            For i As Integer = 0 To list.Count - 1
                If String.Equals(list(i).UniqueName, col.UniqueName, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            For i As Integer = 0 To list.Count - 1
                If String.Equals(list(i).Name, col.Name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Private Function Index(ByVal col As BaseColumn) As Integer
            Dim i As Integer = IndexOf(col)
            If i < 0 Then Throw New ArgumentException("The column " & If(col Is Nothing, "(Nothing)", col.UniqueName) & " is not a column of " & Definition.TableName & ".")
            Return i
        End Function

        ''' <summary>Fills the record from a row read from the database.</summary>
        Friend Sub Load(ByVal row As Object())
            For i As Integer = 0 To _values.Length - 1
                _values(i) = Definition.ColumnList(i).FromRaw(row(i))
                _changed(i) = False
            Next
            _isCreated = True
            _loadedKey = BuildKey()
            _checksum = ComputeChecksum()
        End Sub

        Private Sub Assign(ByVal i As Integer, ByVal value As Object)
            ' NULL and "" count as the same value (an empty form field leaves an empty column alone).
            If String.Equals(ColumnValue.ToRawString(_values(i)), ColumnValue.ToRawString(value), StringComparison.Ordinal) Then Return
            _values(i) = value
            _changed(i) = True
        End Sub

        Public Function GetValue(ByVal col As BaseColumn) As ColumnValue
            Dim i As Integer = IndexOf(col)
            If i < 0 Then Return New ColumnValue(Nothing)
            Return New ColumnValue(_values(i))
        End Function

        Public Sub SetValue(ByVal value As ColumnValue, ByVal col As BaseColumn)
            Dim i As Integer = Index(col)
            Assign(i, Definition.ColumnList(i).FromRaw(If(value Is Nothing, Nothing, value.Raw)))
        End Sub

        ''' <summary>Sets the column from a raw (invariant, database-form) string.</summary>
        Public Sub SetString(ByVal value As String, ByVal col As BaseColumn)
            Dim i As Integer = Index(col)
            Dim c As BaseColumn = Definition.ColumnList(i)
            If value Is Nothing OrElse (value = "" AndAlso Not TypeOf c Is StringColumn) Then
                Assign(i, Nothing)
            Else
                Assign(i, c.FromRaw(value))
            End If
        End Sub

        Public Function GetString(ByVal col As BaseColumn) As String Implements IRecord.GetString
            If col Is Nothing Then Return Nothing
            Dim i As Integer = IndexOf(col)
            If i < 0 OrElse _values(i) Is Nothing Then Return Nothing
            Return ColumnValue.ToRawString(_values(i))
        End Function

        ''' <summary>The display text of the column; for a foreign key, the display column of the referenced row.</summary>
        Public Function Format(ByVal col As BaseColumn) As String
            Dim i As Integer = Index(col)
            Dim c As BaseColumn = Definition.ColumnList(i)
            Dim raw As String = ColumnValue.ToRawString(_values(i))
            If _values(i) IsNot Nothing AndAlso c.FKTable <> "" AndAlso c.FKColumnDisplay <> "" AndAlso _
               Not String.Equals(c.FKColumnDisplay, c.FKColumn, StringComparison.OrdinalIgnoreCase) Then
                Dim display As String = ForeignKeyDisplay(c, raw)
                If display IsNot Nothing Then Return display
            End If
            Return c.Format(raw)
        End Function

        Private Shared Function ForeignKeyDisplay(ByVal c As BaseColumn, ByVal raw As String) As String
            Dim fkTable As BaseTable = BaseTable.CreateInstance(c.FKTable)
            If fkTable Is Nothing Then Return Nothing
            Dim keyCol As BaseColumn = fkTable.TableDefinition.GetByName(c.FKColumn)
            Dim displayCol As BaseColumn = fkTable.TableDefinition.GetByName(c.FKColumnDisplay)
            If keyCol Is Nothing OrElse displayCol Is Nothing Then Return Nothing
            Dim b As SqlBuilder = New SqlBuilder(fkTable.TableDefinition, Nothing)
            Dim sql As String = "SELECT " & b.ColumnExpression(displayCol, Nothing) & " FROM " & b.FromClause() & _
                " WHERE " & b.ColumnExpression(keyCol, Nothing) & " = " & b.AddParameter(SqlBuilder.ToDbValue(keyCol, raw))
            Dim rows As List(Of Object()) = fkTable.Query(b, sql)
            If rows.Count = 0 Then Return Nothing
            Return displayCol.Format(ColumnValue.ToRawString(displayCol.FromRaw(rows(0)(0))))
        End Function

        ''' <summary>Sets the column from text entered by a user (display format).</summary>
        Public Sub Parse(ByVal text As String, ByVal col As BaseColumn)
            Dim i As Integer = Index(col)
            If text = BaseClasses.Utils.MiscUtils.PleaseSelect Then text = Nothing
            Assign(i, Definition.ColumnList(i).ParseText(text))
        End Sub

        Public ReadOnly Property IsCreated() As Boolean
            Get
                Return _isCreated
            End Get
        End Property

        Public ReadOnly Property IsAnyValueChanged() As Boolean
            Get
                For Each c As Boolean In _changed
                    If c Then Return True
                Next
                Return False
            End Get
        End Property

        ''' <summary>INSERT when the record is new, else UPDATE of the changed columns.</summary>
        Public Overridable Sub Save()
            If Definition.Type <> TableDefinition.TableTypes.Table OrElse Definition.PrimaryKey Is Nothing Then
                Throw New NotSupportedException("Records of " & Definition.TableName & " cannot be saved.")
            End If
            If _isCreated Then Update() Else Insert()
        End Sub

        Private Function IsWritable(ByVal c As BaseColumn) As Boolean
            Return Not (c.IsIdentity OrElse c.IsComputed OrElse c.IsReadOnly)
        End Function

        Friend Sub Insert()
            Dim b As SqlBuilder = _table.NewBuilder()
            Dim names As New List(Of String)
            Dim values As New List(Of String)
            For i As Integer = 0 To _values.Length - 1
                Dim c As BaseColumn = Definition.ColumnList(i)
                If Not IsWritable(c) OrElse Not (_changed(i) OrElse _values(i) IsNot Nothing) Then Continue For
                names.Add(SqlBuilder.Quote(c.Name))
                values.Add(b.AddParameter(SqlBuilder.ToDbObject(_values(i))))
            Next
            Dim sql As String = "INSERT INTO " & SqlBuilder.Quote(Definition.TableName)
            If names.Count = 0 Then
                sql &= " DEFAULT VALUES"
            Else
                sql &= " (" & String.Join(", ", names.ToArray()) & ") VALUES (" & String.Join(", ", values.ToArray()) & ")"
            End If
            Dim newId As Long
            _table.Execute(b, sql, newId)
            For i As Integer = 0 To _values.Length - 1
                Dim c As BaseColumn = Definition.ColumnList(i)
                If c.IsIdentity OrElse (c.IsPK AndAlso _values(i) Is Nothing AndAlso Not Definition.PrimaryKey.IsCompositeKey) Then _values(i) = newId
            Next
            Reload(BuildKey())
        End Sub

        Private Sub Update()
            Dim b As SqlBuilder = _table.NewBuilder()
            Dim sets As New List(Of String)
            For i As Integer = 0 To _values.Length - 1
                Dim c As BaseColumn = Definition.ColumnList(i)
                If Not _changed(i) OrElse Not IsWritable(c) Then Continue For
                sets.Add(SqlBuilder.Quote(c.Name) & " = " & b.AddParameter(SqlBuilder.ToDbObject(_values(i))))
            Next
            If sets.Count > 0 Then
                Dim sql As String = "UPDATE " & SqlBuilder.Quote(Definition.TableName) & " SET " & String.Join(", ", sets.ToArray()) & _
                    " WHERE " & _table.KeyCondition(b, If(_loadedKey, BuildKey()))
                _table.Execute(b, sql, 0)
            End If
            Reload(BuildKey())
        End Sub

        Private Sub Reload(ByVal key As KeyValue)
            Dim row As Object() = _table.LoadRow(key)
            If row IsNot Nothing Then
                Load(row)
            Else
                For i As Integer = 0 To _changed.Length - 1
                    _changed(i) = False
                Next
                _isCreated = True
                _loadedKey = key
                _checksum = ComputeChecksum()
            End If
        End Sub

        ''' <summary>The key of the record from its current values (Nothing without a primary key).</summary>
        Friend Function BuildKey() As KeyValue
            Dim pk As BaseKey = Definition.PrimaryKey
            If pk Is Nothing Then Return Nothing
            Dim kv As New KeyValue()
            For Each c As BaseColumn In pk.Columns
                kv.AddElement(KeyValue.ElementName(c), ColumnValue.ToRawString(_values(Index(c))), c.Name)
            Next
            Return kv
        End Function

        Private Function ComputeChecksum() As String
            Dim sb As New System.Text.StringBuilder()
            For Each v As Object In _values
                If v Is Nothing Then
                    sb.Append(ChrW(0))
                Else
                    sb.Append(ColumnValue.ToRawString(v))
                End If
                sb.Append(ChrW(1))
            Next
            Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
                Return BitConverter.ToString(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sb.ToString()))).Replace("-", "")
            End Using
        End Function

        ''' <summary>The concurrency checksum of the row as loaded; Nothing when the table has no
        ''' concurrency method or the record was never read from the database (a new record has no
        ''' stored row to compare with).</summary>
        Public Function GetCheckSumValue() As ColumnValue
            If String.IsNullOrEmpty(Definition.ConcurrencyMethod) OrElse _checksum Is Nothing Then Return Nothing
            Return New ColumnValue(_checksum)
        End Function

        ''' <summary>PK → the XML key; FV:column → the raw field value; FK:constraint → the raw value
        ''' of the column with that foreign key; Nothing when there is no value.</summary>
        Public Function EvaluateExpression(ByVal expression As String) As Object Implements IRecord.EvaluateExpression
            If expression Is Nothing Then Return Nothing
            Dim e As String = expression.Trim()
            If String.Equals(e, "PK", StringComparison.OrdinalIgnoreCase) Then
                Dim kv As KeyValue = BuildKey()
                If kv Is Nothing Then Return Nothing
                For i As Integer = 0 To kv.Count - 1
                    If kv.ValueAt(i) = "" Then Return Nothing
                Next
                Return kv.ToXmlString()
            End If
            Dim colon As Integer = e.IndexOf(":"c)
            If colon < 0 Then Return Nothing
            Dim prefix As String = e.Substring(0, colon).Trim().ToUpperInvariant()
            Dim name As String = e.Substring(colon + 1).Trim()
            Dim col As BaseColumn = Nothing
            If prefix = "FV" Then col = Definition.GetByName(name)
            If prefix = "FK" Then col = Definition.GetByFKName(name)
            If col Is Nothing Then Return Nothing
            Return GetString(col)
        End Function

        ''' <summary>A new, unsaved record of the same class with the same values (identity values
        ''' left out), to be saved as a new row.</summary>
        Public Shared Function Copy(ByVal record As BaseRecord, ByVal flag As Boolean) As BaseRecord
            If record Is Nothing Then Return Nothing
            Dim r As BaseRecord = CType(Activator.CreateInstance(record.GetType(), True), BaseRecord)
            For i As Integer = 0 To r._values.Length - 1
                Dim c As BaseColumn = r.Definition.ColumnList(i)
                Dim j As Integer = record.IndexOf(c)
                If j < 0 OrElse c.IsIdentity Then Continue For
                r._values(i) = record._values(j)
                r._changed(i) = r._values(i) IsNot Nothing
            Next
            Return r
        End Function

        Public Shared Function IsKnownExpressionPrefix(ByVal prefix As String) As Boolean
            If prefix Is Nothing Then Return False
            Select Case prefix.Trim().ToUpperInvariant()
                Case "PK", "FK", "FV", "NOURLENCODE" : Return True
                Case Else : Return False
            End Select
        End Function
    End Class

    <Serializable()> _
    Public Class PrimaryKeyRecord
        Inherits BaseRecord
        Implements IPrimaryKeyRecord

        Protected Sub New(ByVal table As PrimaryKeyTable)
            MyBase.New(table)
        End Sub

        Protected Sub New(ByVal record As PrimaryKeyRecord, ByVal table As PrimaryKeyTable)
            MyBase.New(record, table)
        End Sub

        Public Function GetID() As KeyValue Implements IPrimaryKeyRecord.GetID
            Return BuildKey()
        End Function

        ''' <summary>INSERTs the record (identity key read back).</summary>
        Public Sub Create() Implements IPrimaryKeyRecord.Create
            Insert()
        End Sub

        Private Sub SetStringOfKeyRecord(ByVal value As String, ByVal col As BaseColumn) Implements IPrimaryKeyRecord.SetString
            Me.SetString(value, col)
        End Sub
    End Class

    <Serializable()> _
    Public Class KeylessRecord
        Inherits BaseRecord

        Protected Sub New(ByVal table As KeylessTable)
            MyBase.New(table)
        End Sub

        Protected Sub New(ByVal record As KeylessRecord, ByVal table As KeylessTable)
            MyBase.New(record, table)
        End Sub
    End Class

    ''' <summary>A row of a virtual table (read only; its values come from the joined source tables).</summary>
    <Serializable()> _
    Public Class VirtualRecord
        Inherits BaseRecord

        Protected Sub New(ByVal table As VirtualTable)
            MyBase.New(table)
        End Sub

        Protected Sub New(ByVal record As VirtualRecord, ByVal table As VirtualTable)
            MyBase.New(record, table)
        End Sub

        ''' <summary>The values of all source tables are read with the row itself, so there is
        ''' nothing more to load.</summary>
        Protected Sub LoadInnerRecords()
        End Sub
    End Class

End Namespace
