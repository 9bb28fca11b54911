' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' A primary key value. XML form (ToXmlString, travels in ViewState and URLs):
'   <key><e n="0" c="ProjectID">5</e></key>   (n = element name, c = database column name)
' Text form (ToString, embedded in HTML attributes / JavaScript and read back by
' BaseKey.ParseValue / MiscUtils.GetFieldData): the values in key order, separated by commas,
' with  % , ' " < > & \  and control characters written as %XX.
Imports System.Collections.Generic
Imports System.Text
Imports System.Xml

Namespace BaseClasses.Data

    <Serializable()> _
    Public Class KeyValue

        Private ReadOnly _names As New List(Of String)
        Private ReadOnly _values As New List(Of String)
        Private ReadOnly _columns As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub AddElement(ByVal name As String, ByVal value As String)
            AddElement(name, value, "")
        End Sub

        Friend Sub AddElement(ByVal name As String, ByVal value As String, ByVal columnName As String)
            _names.Add(If(name, ""))
            _values.Add(If(value, ""))
            _columns.Add(If(columnName, ""))
        End Sub

        Friend ReadOnly Property Count() As Integer
            Get
                Return _values.Count
            End Get
        End Property

        ''' <summary>The element name the generated code uses for a key column of its table.</summary>
        Friend Shared Function ElementName(ByVal col As BaseColumn) As String
            If col.Table IsNot Nothing AndAlso (col.Table.Type = TableDefinition.TableTypes.Virtual OrElse col.Table.Type = TableDefinition.TableTypes.View) Then Return col.UniqueName
            Return col.InternalName
        End Function

        ''' <summary>The raw value of the element belonging to col (matched by element name, then by
        ''' database column name, then the only element of a single-valued key); Nothing if none.</summary>
        Friend Function Find(ByVal col As BaseColumn) As String
            If col Is Nothing Then Return Nothing
            For i As Integer = 0 To _names.Count - 1
                If _columns(i) <> "" AndAlso String.Equals(_columns(i), col.Name, StringComparison.OrdinalIgnoreCase) AndAlso _
                   (String.Equals(_names(i), col.InternalName) OrElse String.Equals(_names(i), col.UniqueName, StringComparison.OrdinalIgnoreCase)) Then Return _values(i)
            Next
            For i As Integer = 0 To _names.Count - 1
                If _columns(i) <> "" AndAlso String.Equals(_columns(i), col.Name, StringComparison.OrdinalIgnoreCase) Then Return _values(i)
            Next
            For i As Integer = 0 To _names.Count - 1
                If _columns(i) = "" AndAlso (String.Equals(_names(i), col.UniqueName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(_names(i), col.Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(_names(i), col.InternalName)) Then Return _values(i)
            Next
            If _values.Count = 1 Then Return _values(0)
            Return Nothing
        End Function

        ''' <summary>The value of the i-th element.</summary>
        Friend Function ValueAt(ByVal i As Integer) As String
            Return _values(i)
        End Function

        Public Function GetColumnValue(ByVal col As BaseColumn) As ColumnValue
            Dim v As String = Find(col)
            If v Is Nothing OrElse v = "" Then Return New ColumnValue(Nothing)
            Return New ColumnValue(v)
        End Function

        Public Function ToXmlString() As String
            Dim sb As New StringBuilder("<key>")
            For i As Integer = 0 To _values.Count - 1
                sb.Append("<e n=""").Append(SecurityElementEscape(_names(i))).Append("""")
                If _columns(i) <> "" Then sb.Append(" c=""").Append(SecurityElementEscape(_columns(i))).Append("""")
                sb.Append(">").Append(SecurityElementEscape(_values(i))).Append("</e>")
            Next
            Return sb.Append("</key>").ToString()
        End Function

        Public Shared Function IsXmlKey(ByVal s As String) As Boolean
            Return s IsNot Nothing AndAlso s.TrimStart().StartsWith("<key>", StringComparison.Ordinal)
        End Function

        Public Shared Function XmlToKey(ByVal xml As String) As KeyValue
            Dim doc As New XmlDocument()
            doc.LoadXml(xml)
            Dim kv As New KeyValue()
            For Each e As XmlElement In doc.DocumentElement.SelectNodes("e")
                kv.AddElement(e.GetAttribute("n"), e.InnerText, e.GetAttribute("c"))
            Next
            Return kv
        End Function

        Public Overrides Function ToString() As String
            Dim parts As New List(Of String)
            For Each v As String In _values
                parts.Add(Escape(v))
            Next
            Return String.Join(",", parts.ToArray())
        End Function

        Private Shared Function SecurityElementEscape(ByVal s As String) As String
            Return System.Security.SecurityElement.Escape(s)
        End Function

        Friend Shared Function Escape(ByVal s As String) As String
            Dim sb As New StringBuilder()
            For Each ch As Char In s
                If "%,'""<>&\".IndexOf(ch) >= 0 OrElse Char.IsControl(ch) Then
                    sb.Append("%").Append(AscW(ch).ToString("X2"))
                Else
                    sb.Append(ch)
                End If
            Next
            Return sb.ToString()
        End Function

        Friend Shared Function Unescape(ByVal s As String) As String
            If s.IndexOf("%"c) < 0 Then Return s
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            While i < s.Length
                Dim code As Integer
                If s(i) = "%"c AndAlso i + 2 < s.Length AndAlso _
                   Integer.TryParse(s.Substring(i + 1, 2), Globalization.NumberStyles.HexNumber, Nothing, code) Then
                    sb.Append(ChrW(code))
                    i += 3
                Else
                    sb.Append(s(i))
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function
    End Class

End Namespace
