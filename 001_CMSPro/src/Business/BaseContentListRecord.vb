Option Strict Off
Imports BaseClasses.Data.SqlProvider
Imports System
Imports System.Web
Imports CMSPro.Data
Imports BaseClasses
Imports BaseClasses.Data

Namespace Business


#Region "BaseContentListRecord Class"

    ''' <summary>
    ''' The generated superclass for the <see cref="ContentListRecord"></see> class.
    ''' </summary>
    ''' <remarks>
    ''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
    ''' use the methods of the <see cref="ContentListView"></see> class.
    ''' </remarks>
    ''' <seealso cref="ContentListView"></seealso>
    ''' <seealso cref="ContentListRecord"></seealso>

    <Serializable()> _
    Public Class BaseContentListRecord
        Inherits VirtualRecord

        ''' <summary>
        ''' All column lookups in this class go through this one shared field. It is set once, when
        ''' the class is first used, so every record sees the same column definitions.
        ''' </summary>
        Public Shared ReadOnly TableUtils As ContentListQuery = ContentListQuery.Instance

#Region "Member Variables"


#End Region

#Region "Constructors"

        ''' <summary>
        ''' Protected, so only subclasses can call this directly. The base call comes first, so the
        ''' record is bound to TableUtils before LoadInnerRecords runs.
        ''' </summary>
        Protected Sub New()
            MyBase.New(TableUtils)
            ' Load any records for which this is the "one" end.
            LoadInnerRecords()
        End Sub

        ''' <summary>
        ''' Wraps an existing record against this class's TableUtils, then loads inner records the
        ''' same way the parameterless constructor does.
        ''' </summary>
        Public Sub New(ByVal [record] As VirtualRecord)
            MyBase.New([record], TableUtils)
            LoadInnerRecords()
        End Sub

#End Region

#Region "Accessors"

        Public Function GetBody_ContentValue() As ColumnValue
            Return Me.GetValue(TableUtils.Body_ContentColumn)
        End Function

        Public Function GetBody_ContentFieldValue() As String
            ' Returns the column value as text through ToString, the same read that the
            ' Body_Content property performs.
            Return CType(Me.GetValue(TableUtils.Body_ContentColumn).ToString, String)
        End Function

        Public Sub SetBody_ContentFieldValue(ByVal val As ColumnValue)
            MyBase.SetValue(val, TableUtils.Body_ContentColumn)
        End Sub

        Public Sub SetBody_ContentFieldValue(ByVal val As String)
            Dim colValue As ColumnValue = New ColumnValue(val)
            Me.SetValue(colValue, TableUtils.Body_ContentColumn)
        End Sub

        Public Function GetStoryOrder_ContentValue() As ColumnValue
            Return Me.GetValue(TableUtils.StoryOrder_ContentColumn)
        End Function

        Public Function GetStoryOrder_ContentFieldValue() As Integer
            ' The Integer result alone does not show whether a value was set. Check
            ' StoryOrder_ContentSpecified when that matters.
            Return CType(Me.GetValue(TableUtils.StoryOrder_ContentColumn).ToInt32(), Integer)
        End Function

        Public Sub SetStoryOrder_ContentFieldValue(ByVal val As ColumnValue)
            MyBase.SetValue(val, TableUtils.StoryOrder_ContentColumn)
        End Sub

        Public Sub SetStoryOrder_ContentFieldValue(ByVal val As String)
            ' Text goes through SetString, which leaves conversion to the base class. The Body
            ' setter instead wraps its text in a ColumnValue.
            MyBase.SetString(val, TableUtils.StoryOrder_ContentColumn)
        End Sub

        ''' <summary>
        ''' Double, Decimal and Int64 values are wrapped as given, with no rounding or range check
        ''' here. The getters still read the column back through ToInt32.
        ''' </summary>
        Public Sub SetStoryOrder_ContentFieldValue(ByVal val As Double)
            Dim colValue As ColumnValue = New ColumnValue(val)
            Me.SetValue(colValue, TableUtils.StoryOrder_ContentColumn)
        End Sub

        Public Sub SetStoryOrder_ContentFieldValue(ByVal val As Decimal)
            Dim colValue As ColumnValue = New ColumnValue(val)
            Me.SetValue(colValue, TableUtils.StoryOrder_ContentColumn)
        End Sub

        Public Sub SetStoryOrder_ContentFieldValue(ByVal val As Int64)
            Dim colValue As ColumnValue = New ColumnValue(val)
            Me.SetValue(colValue, TableUtils.StoryOrder_ContentColumn)
        End Sub


        ''' <summary>
        ''' ContentID has no Set...FieldValue overloads, so the ContentID_Content property setter is
        ''' the only write path in this class.
        ''' </summary>
        Public Function GetContentID_ContentValue() As ColumnValue
            Return Me.GetValue(TableUtils.ContentID_ContentColumn)
        End Function

        Public Function GetContentID_ContentFieldValue() As Integer
            Return CType(Me.GetValue(TableUtils.ContentID_ContentColumn).ToInt32(), Integer)
        End Function


        Public Function GetContentUnitID_ContentValue() As ColumnValue
            Return Me.GetValue(TableUtils.ContentUnitID_ContentColumn)
        End Function

        Public Function GetContentUnitID_ContentFieldValue() As Integer
            Return CType(Me.GetValue(TableUtils.ContentUnitID_ContentColumn).ToInt32(), Integer)
        End Function

        ''' <summary>
        ''' Same overload set as StoryOrder: ColumnValue and number values are stored directly, and
        ''' strings go through SetString.
        ''' </summary>
        Public Sub SetContentUnitID_ContentFieldValue(ByVal val As ColumnValue)
            MyBase.SetValue(val, TableUtils.ContentUnitID_ContentColumn)
        End Sub

        Public Sub SetContentUnitID_ContentFieldValue(ByVal val As String)
            MyBase.SetString(val, TableUtils.ContentUnitID_ContentColumn)
        End Sub

        Public Sub SetContentUnitID_ContentFieldValue(ByVal val As Double)
            Dim colValue As ColumnValue = New ColumnValue(val)
            Me.SetValue(colValue, TableUtils.ContentUnitID_ContentColumn)
        End Sub

        Public Sub SetContentUnitID_ContentFieldValue(ByVal val As Decimal)
            Dim colValue As ColumnValue = New ColumnValue(val)
            Me.SetValue(colValue, TableUtils.ContentUnitID_ContentColumn)
        End Sub

        Public Sub SetContentUnitID_ContentFieldValue(ByVal val As Int64)
            Dim colValue As ColumnValue = New ColumnValue(val)
            Me.SetValue(colValue, TableUtils.ContentUnitID_ContentColumn)
        End Sub


        ''' <summary>
        ''' This is a convenience method that provides direct access to the value of the associated column.
        ''' </summary>
        ''' <remarks>
        ''' Returns <c>null</c> when the value is <c>null</c> in the database.
        ''' </remarks>

        Public Property Body_Content() As String
            Get
                Return CType(Me.GetValue(TableUtils.Body_ContentColumn).ToString, String)
            End Get
            Set(ByVal Value As String)
                ' This setter uses SetString, while SetBody_ContentFieldValue(String) wraps the
                ' text in a ColumnValue, so the two write paths for this column differ.
                MyBase.SetString(Value, TableUtils.Body_ContentColumn)
            End Set
        End Property

        ''' <summary>
        ''' This is a convenience method that allows to check whether a value is set against a column or not.
        ''' </summary>
        ''' <remarks>
        ''' Returns <c>true</c> when a value is set; <c>false</c> otherwise. This method is particularly important for 
        ''' the fields of number or checkbox types, because these fields values will be "zero" by default and it won't be 
        ''' obvious to know if it's the original default value or has been set against the column.
        ''' </remarks>

        Public ReadOnly Property Body_ContentSpecified() As Boolean
            Get
                ' A missing ColumnValue and a null one both count as unset. AndAlso stops before
                ' IsNull is read on Nothing.
                Dim val As ColumnValue = Me.GetValue(TableUtils.Body_ContentColumn)
                If Not val Is Nothing AndAlso Not val.IsNull Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns the column's declared default as text, not the current value.
        ''' </summary>
        Public ReadOnly Property Body_ContentDefault() As String
            Get
                Return TableUtils.Body_ContentColumn.DefaultValue
            End Get
        End Property

        ''' <summary>
        ''' This is a convenience method that provides direct access to the value of the associated column.
        ''' </summary>
        ''' <remarks>
        ''' Returns <c>null</c> when the value is <c>null</c> in the database.
        ''' </remarks>

        Public Property StoryOrder_Content() As Integer
            Get
                Return CType(Me.GetValue(TableUtils.StoryOrder_ContentColumn).ToInt32(), Integer)
            End Get
            Set(ByVal Value As Integer)
                ' Stores the Integer as given, with no range check and no check for the same order
                ' on other entries.
                Me.SetValue(New ColumnValue(Value), TableUtils.StoryOrder_ContentColumn)
            End Set
        End Property

        ''' <summary>
        ''' This is a convenience method that allows to check whether a value is set against a column or not.
        ''' </summary>
        ''' <remarks>
        ''' Returns <c>true</c> when a value is set; <c>false</c> otherwise. This method is particularly important for 
        ''' the fields of number or checkbox types, because these fields values will be "zero" by default and it won't be 
        ''' obvious to know if it's the original default value or has been set against the column.
        ''' </remarks>

        Public ReadOnly Property StoryOrder_ContentSpecified() As Boolean
            Get
                Dim val As ColumnValue = Me.GetValue(TableUtils.StoryOrder_ContentColumn)
                If Not val Is Nothing AndAlso Not val.IsNull Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' The default is a String even though the column is read as Integer, so parse it before
        ''' any numeric use.
        ''' </summary>
        Public ReadOnly Property StoryOrder_ContentDefault() As String
            Get
                Return TableUtils.StoryOrder_ContentColumn.DefaultValue
            End Get
        End Property

        ''' <summary>
        ''' This is a convenience method that provides direct access to the value of the associated column.
        ''' </summary>
        ''' <remarks>
        ''' Returns <c>null</c> when the value is <c>null</c> in the database.
        ''' </remarks>

        Public Property ContentID_Content() As Integer
            Get
                Return CType(Me.GetValue(TableUtils.ContentID_ContentColumn).ToInt32(), Integer)
            End Get
            Set(ByVal Value As Integer)
                ' Writes the ContentID column directly. Nothing here checks whether another entry
                ' already uses the new value.
                Me.SetValue(New ColumnValue(Value), TableUtils.ContentID_ContentColumn)
            End Set
        End Property

        ''' <summary>
        ''' This is a convenience method that allows to check whether a value is set against a column or not.
        ''' </summary>
        ''' <remarks>
        ''' Returns <c>true</c> when a value is set; <c>false</c> otherwise. This method is particularly important for 
        ''' the fields of number or checkbox types, because these fields values will be "zero" by default and it won't be 
        ''' obvious to know if it's the original default value or has been set against the column.
        ''' </remarks>

        Public ReadOnly Property ContentID_ContentSpecified() As Boolean
            Get
                ' Same rule as Body_ContentSpecified: Nothing or a null ColumnValue means unset,
                ' so a 0 from ContentID_Content proves nothing by itself.
                Dim val As ColumnValue = Me.GetValue(TableUtils.ContentID_ContentColumn)
                If Not val Is Nothing AndAlso Not val.IsNull Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property ContentID_ContentDefault() As String
            Get
                Return TableUtils.ContentID_ContentColumn.DefaultValue
            End Get
        End Property

        ''' <summary>
        ''' This is a convenience method that provides direct access to the value of the associated column.
        ''' </summary>
        ''' <remarks>
        ''' Returns <c>null</c> when the value is <c>null</c> in the database.
        ''' </remarks>

        Public Property ContentUnitID_Content() As Integer
            Get
                ' Integer view through ToInt32, like the other ID getter. Pair it with
                ' ContentUnitID_ContentSpecified to detect an unset unit.
                Return CType(Me.GetValue(TableUtils.ContentUnitID_ContentColumn).ToInt32(), Integer)
            End Get
            Set(ByVal Value As Integer)
                Me.SetValue(New ColumnValue(Value), TableUtils.ContentUnitID_ContentColumn)
            End Set
        End Property

        ''' <summary>
        ''' This is a convenience method that allows to check whether a value is set against a column or not.
        ''' </summary>
        ''' <remarks>
        ''' Returns <c>true</c> when a value is set; <c>false</c> otherwise. This method is particularly important for 
        ''' the fields of number or checkbox types, because these fields values will be "zero" by default and it won't be 
        ''' obvious to know if it's the original default value or has been set against the column.
        ''' </remarks>

        Public ReadOnly Property ContentUnitID_ContentSpecified() As Boolean
            Get
                Dim val As ColumnValue = Me.GetValue(TableUtils.ContentUnitID_ContentColumn)
                If Not val Is Nothing AndAlso Not val.IsNull Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property ContentUnitID_ContentDefault() As String
            Get
                Return TableUtils.ContentUnitID_ContentColumn.DefaultValue
            End Get
        End Property


#End Region

    End Class

#End Region

End Namespace
