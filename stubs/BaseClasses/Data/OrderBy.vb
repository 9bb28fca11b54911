' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Sort specifications and column selections of queries.
' OrderBy XML: <orderBy><item table="CMSPro.Business.XTable, App_Code" column="UniqueName" dir="Asc"/></orderBy>
Imports System.Collections.Generic
Imports System.Xml

Namespace BaseClasses.Data

    <Serializable()> _
    Public Class OrderByItem

        Public Enum OrderDir
            Asc
            Desc
        End Enum

        Friend ReadOnly Column As BaseColumn
        Friend Direction As OrderDir

        Friend Sub New(ByVal col As BaseColumn, ByVal dir As OrderDir)
            Column = col
            Direction = dir
        End Sub

        Public Sub Reverse()
            Direction = If(Direction = OrderDir.Asc, OrderDir.Desc, OrderDir.Asc)
        End Sub
    End Class

    <Serializable()> _
    Public Class OrderBy

        Private ReadOnly _items As New List(Of OrderByItem)

        Public Sub New(ByVal flag1 As Boolean, ByVal flag2 As Boolean)
        End Sub

        Friend ReadOnly Property Items() As List(Of OrderByItem)
            Get
                Return _items
            End Get
        End Property

        Public Sub Add(ByVal col As BaseColumn, ByVal direction As OrderByItem.OrderDir)
            If col Is Nothing Then Return
            Dim existing As OrderByItem = Find(col)
            If existing IsNot Nothing Then _items.Remove(existing)
            _items.Add(New OrderByItem(col, direction))
        End Sub

        Public Function Find(ByVal col As BaseColumn) As OrderByItem
            For Each i As OrderByItem In _items
                If i.Column Is col Then Return i
            Next
            Return Nothing
        End Function

        Public Sub Reset()
            _items.Clear()
        End Sub

        Public Function ToXmlString() As String
            Dim doc As New XmlDocument()
            Dim root As XmlElement = doc.CreateElement("orderBy")
            doc.AppendChild(root)
            For Each i As OrderByItem In _items
                Dim e As XmlElement = doc.CreateElement("item")
                e.SetAttribute("table", If(i.Column.Table.TableClassName, ""))
                e.SetAttribute("column", i.Column.UniqueName)
                e.SetAttribute("dir", i.Direction.ToString())
                root.AppendChild(e)
            Next
            Return doc.OuterXml
        End Function

        Public Shared Function FromXmlString(ByVal xml As String) As OrderBy
            Dim ob As New OrderBy(False, False)
            If xml Is Nothing OrElse xml.Trim() = "" Then Return ob
            Dim doc As New XmlDocument()
            doc.LoadXml(xml)
            For Each e As XmlElement In doc.DocumentElement.SelectNodes("item")
                Dim table As BaseTable = BaseTable.CreateInstance(e.GetAttribute("table"))
                If table Is Nothing Then Continue For
                Dim col As BaseColumn = table.TableDefinition.ColumnList.GetByUniqueName(e.GetAttribute("column"))
                If col Is Nothing Then Continue For
                ob.Add(col, CType([Enum].Parse(GetType(OrderByItem.OrderDir), e.GetAttribute("dir")), OrderByItem.OrderDir))
            Next
            Return ob
        End Function
    End Class

    Public Class SqlBuilderColumnOperation
        Public Enum OperationType
            None
            SUM
            COUNT
        End Enum
    End Class

    ''' <summary>The columns (plain or aggregated) a GetColumnValues / GetColumnStatistics query selects.</summary>
    Public Class SqlBuilderColumnSelection

        Friend ReadOnly IsDistinct As Boolean
        Friend ReadOnly Columns As New List(Of BaseColumn)
        Friend ReadOnly Operations As New List(Of SqlBuilderColumnOperation.OperationType)

        Public Sub New(ByVal flag1 As Boolean, ByVal isDistinct As Boolean)
            Me.IsDistinct = isDistinct
        End Sub

        Public Sub AddColumn(ByVal col As BaseColumn)
            AddColumn(col, SqlBuilderColumnOperation.OperationType.None)
        End Sub

        Public Sub AddColumn(ByVal col As BaseColumn, ByVal op As SqlBuilderColumnOperation.OperationType)
            If col Is Nothing Then Throw New ArgumentNullException("col")
            Columns.Add(col)
            Operations.Add(op)
        End Sub
    End Class

End Namespace
