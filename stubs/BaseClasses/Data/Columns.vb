' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Column metadata (one class per XML columnType), the column list and the value holder.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Globalization

Namespace BaseClasses.Data

    ''' <summary>One column of a table definition, built by XmlTableDefinition from a Column element.</summary>
    <Serializable()> _
    Public Class BaseColumn

        Public Enum ColumnTypes
            Normal = 0
            Aggregate = 1
            CheckSum = 2
            Unique_Identifier = 3
        End Enum

        Friend Name As String = ""             ' columnName: the database column
        Friend TableAlias As String = ""       ' columnTableAliasName (virtual tables)
        Friend TableClassName As String = ""   ' columnTableClassName (virtual tables)
        Friend ColumnNum As Integer
        Friend Default_ As String = ""
        Friend IsPK As Boolean
        Friend IsIdentity As Boolean
        Friend IsComputed As Boolean
        Friend IsReadOnly As Boolean
        Friend NoTrim As Boolean
        Friend FKName As String = ""
        Friend FKTable As String = ""
        Friend FKColumn As String = ""
        Friend FKColumnDisplay As String = ""
        Friend Internal As String = ""
        Friend Table As TableDefinition

        Public ReadOnly Property DefaultValue() As String
            Get
                Return Default_
            End Get
        End Property

        Public ReadOnly Property InternalName() As String
            Get
                Return Internal
            End Get
        End Property

        ''' <summary>"Column" for tables, "Alias.Column" for the columns of virtual tables.</summary>
        Public ReadOnly Property UniqueName() As String
            Get
                If TableAlias <> "" Then Return TableAlias & "." & Name
                Return Name
            End Get
        End Property

        Public ReadOnly Property IsValuesReadOnly() As Boolean
            Get
                Return IsReadOnly OrElse IsIdentity OrElse IsComputed
            End Get
        End Property

        Public ReadOnly Property ColumnType() As ColumnTypes
            Get
                Return ColumnTypes.Normal
            End Get
        End Property

        ''' <summary>Formats a raw (invariant, database-form) value for display.</summary>
        Public Overridable Function Format(ByVal value As String) As String
            If value Is Nothing Then Return ""
            Return value
        End Function

        ''' <summary>Turns display text into the raw (invariant) form stored in the database; Nothing for no value.</summary>
        Friend Overridable Function ParseText(ByVal text As String) As Object
            If text Is Nothing Then Return Nothing
            If Not NoTrim Then text = text.Trim()
            If text = "" Then Return Nothing
            Return text
        End Function

        ''' <summary>Converts a raw value (from the database or a raw string) to the stored CLR value.</summary>
        Friend Overridable Function FromRaw(ByVal value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            If TypeOf value Is String Then Return value
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function
    End Class

    <Serializable()> _
    Public Class NumberColumn
        Inherits BaseColumn

        Public Overrides Function Format(ByVal value As String) As String
            If value Is Nothing OrElse value.Trim() = "" Then Return ""
            Dim d As Decimal
            If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, d) Then
                Return d.ToString("0.##########", CultureInfo.CurrentCulture)
            End If
            Return value
        End Function

        Friend Overrides Function ParseText(ByVal text As String) As Object
            If text Is Nothing OrElse text.Trim() = "" Then Return Nothing
            Dim d As Decimal
            If Decimal.TryParse(text.Trim(), NumberStyles.Any, CultureInfo.CurrentCulture, d) OrElse _
               Decimal.TryParse(text.Trim(), NumberStyles.Any, CultureInfo.InvariantCulture, d) Then
                Return FromRaw(d)
            End If
            Throw New FormatException("""" & text & """ is not a valid number.")
        End Function

        Friend Overrides Function FromRaw(ByVal value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            If TypeOf value Is String Then
                Dim s As String = CStr(value).Trim()
                If s = "" Then Return Nothing
                Dim d As Decimal = Decimal.Parse(s, NumberStyles.Any, CultureInfo.InvariantCulture)
                If d = Decimal.Truncate(d) AndAlso Math.Abs(d) <= Long.MaxValue Then Return CLng(d)
                Return d
            End If
            If TypeOf value Is Integer OrElse TypeOf value Is Long OrElse TypeOf value Is Short OrElse TypeOf value Is Byte Then Return Convert.ToInt64(value)
            Dim dv As Decimal = Convert.ToDecimal(value, CultureInfo.InvariantCulture)
            If dv = Decimal.Truncate(dv) Then Return CLng(dv)
            Return dv
        End Function
    End Class

    <Serializable()> _
    Public Class StringColumn
        Inherits BaseColumn
    End Class

    <Serializable()> _
    Public Class ClobColumn
        Inherits StringColumn
    End Class

    <Serializable()> _
    Public Class UrlColumn
        Inherits StringColumn
    End Class

    <Serializable()> _
    Public Class EmailColumn
        Inherits StringColumn
    End Class

    <Serializable()> _
    Public Class PasswordColumn
        Inherits StringColumn
    End Class

    <Serializable()> _
    Public Class DateColumn
        Inherits BaseColumn

        Friend Const RawFormat As String = "yyyy-MM-dd HH:mm:ss"

        Public Overrides Function Format(ByVal value As String) As String
            If value Is Nothing OrElse value.Trim() = "" Then Return ""
            Dim d As DateTime
            If DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                If d.TimeOfDay = TimeSpan.Zero Then Return d.ToString("d", CultureInfo.CurrentCulture)
                Return d.ToString("g", CultureInfo.CurrentCulture)
            End If
            Return value
        End Function

        Friend Overrides Function ParseText(ByVal text As String) As Object
            If text Is Nothing OrElse text.Trim() = "" Then Return Nothing
            Dim d As DateTime
            If DateTime.TryParse(text.Trim(), CultureInfo.CurrentCulture, DateTimeStyles.None, d) OrElse _
               DateTime.TryParse(text.Trim(), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                Return d
            End If
            Throw New FormatException("""" & text & """ is not a valid date.")
        End Function

        Friend Overrides Function FromRaw(ByVal value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            If TypeOf value Is DateTime Then Return value
            Dim s As String = Convert.ToString(value, CultureInfo.InvariantCulture).Trim()
            If s = "" Then Return Nothing
            Return DateTime.Parse(s, CultureInfo.InvariantCulture)
        End Function
    End Class

    <Serializable()> _
    Public Class ImageColumn
        Inherits BaseColumn

        Public Overrides Function Format(ByVal value As String) As String
            Return ""
        End Function

        Friend Overrides Function ParseText(ByVal text As String) As Object
            If text Is Nothing OrElse text = "" Then Return Nothing
            Return Convert.FromBase64String(text)
        End Function

        Friend Overrides Function FromRaw(ByVal value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            If TypeOf value Is Byte() Then Return value
            Dim s As String = Convert.ToString(value, CultureInfo.InvariantCulture)
            If s = "" Then Return Nothing
            Return Convert.FromBase64String(s)
        End Function
    End Class

    ''' <summary>The columns of a table in XML document order.</summary>
    <Serializable()> _
    Public Class ColumnList
        Implements IEnumerable

        Private ReadOnly _items As New List(Of BaseColumn)

        Friend Sub Add(ByVal col As BaseColumn)
            _items.Add(col)
        End Sub

        Friend ReadOnly Property Count() As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As BaseColumn
            Get
                Return _items(index)
            End Get
        End Property

        Public Function GetByUniqueName(ByVal uniqueName As String) As BaseColumn
            For Each c As BaseColumn In _items
                If String.Equals(c.UniqueName, uniqueName, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Return Nothing
        End Function

        Public Function GetByNumber(ByVal number As Integer) As BaseColumn
            For Each c As BaseColumn In _items
                If c.ColumnNum = number Then Return c
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Friend Function ToArray() As BaseColumn()
            Return _items.ToArray()
        End Function
    End Class

    ''' <summary>The value of one field. Nothing inside means NULL.</summary>
    <Serializable()> _
    Public Class ColumnValue

        Friend ReadOnly Raw As Object

        Public Sub New(ByVal value As Object)
            If TypeOf value Is DBNull Then value = Nothing
            Raw = value
        End Sub

        Public ReadOnly Property IsNull() As Boolean
            Get
                Return Raw Is Nothing
            End Get
        End Property

        Public Function ToInt32() As Integer
            If Raw Is Nothing Then Return 0
            If TypeOf Raw Is String Then
                If CStr(Raw).Trim() = "" Then Return 0
                Return CInt(Decimal.Parse(CStr(Raw), NumberStyles.Any, CultureInfo.InvariantCulture))
            End If
            Return Convert.ToInt32(Raw, CultureInfo.InvariantCulture)
        End Function

        Public Function ToDateTime() As DateTime
            If Raw Is Nothing Then Return DateTime.MinValue
            If TypeOf Raw Is DateTime Then Return CDate(Raw)
            Return DateTime.Parse(Convert.ToString(Raw, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
        End Function

        Public Function ToBinary() As Byte()
            If Raw Is Nothing Then Return Nothing
            If TypeOf Raw Is Byte() Then Return CType(Raw, Byte())
            Return System.Text.Encoding.UTF8.GetBytes(Me.ToString())
        End Function

        ''' <summary>The invariant raw text of the value ("" for NULL).</summary>
        Public Overrides Function ToString() As String
            Return ToRawString(Raw)
        End Function

        Public ReadOnly Property Value() As String
            Get
                Return Me.ToString()
            End Get
        End Property

        Friend Shared Function ToRawString(ByVal v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            If TypeOf v Is DateTime Then Return CDate(v).ToString(DateColumn.RawFormat, CultureInfo.InvariantCulture)
            If TypeOf v Is Byte() Then Return Convert.ToBase64String(CType(v, Byte()))
            If TypeOf v Is Decimal Then Return CDec(v).ToString("0.############################", CultureInfo.InvariantCulture)
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
