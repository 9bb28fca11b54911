#Region "Imports statements"

Option Strict On
Imports System

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Imports CMSPro.Business

#End Region


Namespace Business

#Region "BaseContentUnitDefinitionRecord Class"

    ''' <summary>
    ''' The generated superclass for the <see cref="ContentUnitDefinitionRecord"></see> class.
    ''' </summary>
    ''' <remarks>
    ''' This class is not intended to be instantiated directly.  To obtain an instance of this class, use the methods of the <see cref="ContentUnitDefinitionTable"></see> class.
    ''' </remarks>
    ''' <seealso cref="ContentUnitDefinitionTable"></seealso>
    ''' <seealso cref="ContentUnitDefinitionRecord"></seealso>

    <Serializable()> _
    Public class BaseContentUnitDefinitionRecord 
        Inherits PrimaryKeyRecord
    

        ''' <summary>
        ''' Every record of this class shares this one table instance, and both constructors hand it
        ''' to PrimaryKeyRecord, so all column lookups below resolve against the same
        ''' ContentUnitDefinitionTable metadata.
        ''' </summary>
        Public Shared ReadOnly TableUtils As ContentUnitDefinitionTable = ContentUnitDefinitionTable.Instance

        ''' <summary>
        ''' Protected, so records come from the derived ContentUnitDefinitionRecord or the table's
        ''' methods rather than direct construction; the new record starts bound to TableUtils.
        ''' </summary>
        Protected Sub New()
            MyBase.New(TableUtils)
        End Sub

        ''' <summary>
        ''' Builds this record from another PrimaryKeyRecord while binding it to this table, so an
        ''' existing record can be read through the typed accessors below.
        ''' </summary>
        Protected Sub New(ByVal record As PrimaryKeyRecord)
            MyBase.New(record, TableUtils)
        End Sub

#Region "Convenience methods to get/set values of fields"


    '''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitDefinitionID).Value
	'''</remarks>
    public Function GetContentUnitDefinitionIDValue() As BaseClasses.Data.ColumnValue
		' Returns the raw ColumnValue, which can carry a null; use this form instead of the
		' FieldValue form when an unset key must be told apart from a number.
		return Me.GetValue(TableUtils.ContentUnitDefinitionIDColumn)
	End Function

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitDefinitionID).Value
	'''</remarks>
	Public Function GetContentUnitDefinitionIDFieldValue() As Integer
		' ToInt32 is applied with no null check; when the column may be unset, test
		' ContentUnitDefinitionIDSpecified first instead of trusting the returned number.
		return Me.GetValue(TableUtils.ContentUnitDefinitionIDColumn).ToInt32()
	End Function

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.ContentSection).Value
	'''</remarks>
    public Function GetContentSectionValue() As BaseClasses.Data.ColumnValue
		return Me.GetValue(TableUtils.ContentSectionColumn)
	End Function

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.ContentSection).Value
	'''</remarks>
	Public Function GetContentSectionFieldValue() As Integer
		return Me.GetValue(TableUtils.ContentSectionColumn).ToInt32()
	End Function

	'''<summary>
	'''This is a convenience method that allows direct modification of the value of the associated field
	'''</summary>
    Public Sub SetContentSectionFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
        ' Passes the ColumnValue through untouched, so whatever null or typed state it carries
        ' reaches the column as it is.
        Me.SetValue(val, TableUtils.ContentSectionColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.ContentSection,  value)
    '''</remarks>
    Public Sub SetContentSectionFieldValue(ByVal val As System.String)
        ' Text goes through SetString against an integer column, leaving the record base to
        ' interpret a string such as "12"; nothing here checks that it is numeric.
        Me.SetString(val, TableUtils.ContentSectionColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.ContentSection, value)
    '''</remarks>
    Public Sub SetContentSectionFieldValue(ByVal val As System.Double)
        ' This method does no rounding, so whether a value such as 2.5 ends up as 2, 3 or an error
        ' is not decided here.
        Me.SetValue(New ColumnValue(val), TableUtils.ContentSectionColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.ContentSection, value)
    '''</remarks>
    Public Sub SetContentSectionFieldValue(ByVal val As System.Decimal)
        ' As with the Double overload, a Decimal such as 7.75 is wrapped with no rounding or range
        ' check of its own.
        Me.SetValue(New ColumnValue(val), TableUtils.ContentSectionColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.ContentSection, value)
    '''</remarks>
    Public Sub SetContentSectionFieldValue(ByVal val As System.Int64)
        ' No range check here: an Int64 such as 3000000000 is larger than Int32.MaxValue
        ' (2147483647), yet the ContentSection property reads this column back with ToInt32.
        Me.SetValue(New ColumnValue(val), TableUtils.ContentSectionColumn)
    End Sub


    '''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitDescription).Value
	'''</remarks>
    public Function GetContentUnitDescriptionValue() As BaseClasses.Data.ColumnValue
		return Me.GetValue(TableUtils.ContentUnitDescriptionColumn)
	End Function

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitDescription).Value
	'''</remarks>
	Public Function GetContentUnitDescriptionFieldValue() As String
		' Uses ToString of the column value; check ContentUnitDescriptionSpecified when a null
		' description must be told apart from whatever text a null converts to.
		return Me.GetValue(TableUtils.ContentUnitDescriptionColumn).ToString()
	End Function

	'''<summary>
	'''This is a convenience method that allows direct modification of the value of the associated field
	'''</summary>
    Public Sub SetContentUnitDescriptionFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
        Me.SetValue(val, TableUtils.ContentUnitDescriptionColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitDescription,  value)
    '''</remarks>
    Public Sub SetContentUnitDescriptionFieldValue(ByVal val As System.String)
        ' Unlike the ContentUnitDescription property, which calls SetString, this overload wraps
        ' the string in a ColumnValue and calls SetValue, so the two setters take different paths
        ' into the record base.
        Dim cv As BaseClasses.Data.ColumnValue = New ColumnValue(val)
        Me.SetValue(cv, TableUtils.ContentUnitDescriptionColumn)
    End Sub


    '''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitType).Value
	'''</remarks>
    public Function GetContentUnitTypeValue() As BaseClasses.Data.ColumnValue
		return Me.GetValue(TableUtils.ContentUnitTypeColumn)
	End Function

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitType).Value
	'''</remarks>
	Public Function GetContentUnitTypeFieldValue() As Integer
		' The type comes back only as an Int32 code; this class gives no meaning to any code.
		return Me.GetValue(TableUtils.ContentUnitTypeColumn).ToInt32()
	End Function

	'''<summary>
	'''This is a convenience method that allows direct modification of the value of the associated field
	'''</summary>
    Public Sub SetContentUnitTypeFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
        Me.SetValue(val, TableUtils.ContentUnitTypeColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitType,  value)
    '''</remarks>
    Public Sub SetContentUnitTypeFieldValue(ByVal val As System.String)
        ' Same SetString path as the section setter: a string like "3" is handed over without
        ' being parsed here.
        Me.SetString(val, TableUtils.ContentUnitTypeColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitType, value)
    '''</remarks>
    Public Sub SetContentUnitTypeFieldValue(ByVal val As System.Double)
        ' As for the section, the Double, Decimal and Int64 overloads of this setter do no
        ' rounding or range check before wrapping the value.
        Me.SetValue(New ColumnValue(val), TableUtils.ContentUnitTypeColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitType, value)
    '''</remarks>
    Public Sub SetContentUnitTypeFieldValue(ByVal val As System.Decimal)
        Me.SetValue(New ColumnValue(val), TableUtils.ContentUnitTypeColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.ContentUnitType, value)
    '''</remarks>
    Public Sub SetContentUnitTypeFieldValue(ByVal val As System.Int64)
        Me.SetValue(New ColumnValue(val), TableUtils.ContentUnitTypeColumn)
    End Sub


    '''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.OrderBy).Value
	'''</remarks>
    public Function GetOrderByValue() As BaseClasses.Data.ColumnValue
		return Me.GetValue(TableUtils.OrderByColumn)
	End Function

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.OrderBy).Value
	'''</remarks>
	Public Function GetOrderByFieldValue() As Integer
		' The sort position is read with ToInt32; check OrderBySpecified first, since this getter
		' alone cannot show whether a position was ever stored.
		return Me.GetValue(TableUtils.OrderByColumn).ToInt32()
	End Function

	'''<summary>
	'''This is a convenience method that allows direct modification of the value of the associated field
	'''</summary>
    Public Sub SetOrderByFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
        Me.SetValue(val, TableUtils.OrderByColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.OrderBy,  value)
    '''</remarks>
    Public Sub SetOrderByFieldValue(ByVal val As System.String)
        ' A position given as text, for example "10", goes through SetString like the other
        ' integer columns; nothing here checks for the same position on two records.
        Me.SetString(val, TableUtils.OrderByColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.OrderBy, value)
    '''</remarks>
    Public Sub SetOrderByFieldValue(ByVal val As System.Double)
        ' This method does not round, so fractional positions such as 1.5 are passed on as they
        ' are.
        Me.SetValue(New ColumnValue(val), TableUtils.OrderByColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.OrderBy, value)
    '''</remarks>
    Public Sub SetOrderByFieldValue(ByVal val As System.Decimal)
        Me.SetValue(New ColumnValue(val), TableUtils.OrderByColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.OrderBy, value)
    '''</remarks>
    Public Sub SetOrderByFieldValue(ByVal val As System.Int64)
        Me.SetValue(New ColumnValue(val), TableUtils.OrderByColumn)
    End Sub


    '''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.IndexPageLocation).Value
	'''</remarks>
    public Function GetIndexPageLocationValue() As BaseClasses.Data.ColumnValue
		return Me.GetValue(TableUtils.IndexPageLocationColumn)
	End Function

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.IndexPageLocation).Value
	'''</remarks>
	Public Function GetIndexPageLocationFieldValue() As String
		' The index page address comes back as text from ToString; check
		' IndexPageLocationSpecified when a null address must be told apart from text.
		return Me.GetValue(TableUtils.IndexPageLocationColumn).ToString()
	End Function

	'''<summary>
	'''This is a convenience method that allows direct modification of the value of the associated field
	'''</summary>
    Public Sub SetIndexPageLocationFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
        Me.SetValue(val, TableUtils.IndexPageLocationColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.IndexPageLocation,  value)
    '''</remarks>
    Public Sub SetIndexPageLocationFieldValue(ByVal val As System.String)
        ' Wrapped in a ColumnValue and set with SetValue, whereas the IndexPageLocation property
        ' uses SetString; the address is not validated here.
        Dim cv As BaseClasses.Data.ColumnValue = New ColumnValue(val)
        Me.SetValue(cv, TableUtils.IndexPageLocationColumn)
    End Sub


    '''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.StoryPageLocation).Value
	'''</remarks>
    public Function GetStoryPageLocationValue() As BaseClasses.Data.ColumnValue
		return Me.GetValue(TableUtils.StoryPageLocationColumn)
	End Function

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This works the same way as new ColumnValue(ContentUnitDefinitionTable.StoryPageLocation).Value
	'''</remarks>
	Public Function GetStoryPageLocationFieldValue() As String
		' Same ToString read as the index address; StoryPageLocationSpecified is the way to detect
		' a null.
		return Me.GetValue(TableUtils.StoryPageLocationColumn).ToString()
	End Function

	'''<summary>
	'''This is a convenience method that allows direct modification of the value of the associated field
	'''</summary>
    Public Sub SetStoryPageLocationFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
        Me.SetValue(val, TableUtils.StoryPageLocationColumn)
    End Sub

    '''<summary>
    '''This is a convenience method that allows direct modification of the value of the associated field
    '''</summary>
    '''<remarks>
    '''This works exactly the same way as new ColumnValue(ContentUnitDefinitionTable.StoryPageLocation,  value)
    '''</remarks>
    Public Sub SetStoryPageLocationFieldValue(ByVal val As System.String)
        ' Same ColumnValue and SetValue path as the index address setter, not the SetString path
        ' the StoryPageLocation property uses.
        Dim cv As BaseClasses.Data.ColumnValue = New ColumnValue(val)
        Me.SetValue(cv, TableUtils.StoryPageLocationColumn)
    End Sub


#End Region

#Region "Convenience methods to get field names"

    '''<summary>
	'''This is a convenience property that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetFieldValue method
	'''</remarks>
    Public Property ContentUnitDefinitionID() As System.Int32
        Get
            ' Read with ToInt32 and no null check; test ContentUnitDefinitionIDSpecified first
            ' when the key may be unset.
            Return Me.GetValue(TableUtils.ContentUnitDefinitionIDColumn).ToInt32

        End Get
        Set(ByVal value As System.Int32)
            ' Any Int32 is accepted here; this setter does not check whether another record
            ' already uses the value.
            Me.SetValue(New ColumnValue(value), TableUtils.ContentUnitDefinitionIDColumn)
        End Set
    End Property

	'''<summary>
	'''This is a convenience method that provides access to the existence of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the IsNull method
	'''</remarks>
    Public ReadOnly Property ContentUnitDefinitionIDSpecified() As Boolean
        Get
            Dim val As BaseClasses.Data.ColumnValue
            val = Me.GetValue(TableUtils.ContentUnitDefinitionIDColumn)
            ' AndAlso short-circuits, so IsNull is called only when GetValue returned an object; a
            ' column that was never set and a column holding null both give False.
            Return (val IsNot Nothing) AndAlso (Not val.IsNull)
        End Get
    End Property

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetDefaultValue method
	'''</remarks>
    Public ReadOnly Property ContentUnitDefinitionIDDefault() As String
        Get
            ' DefaultValue comes back as a String even though the column is Int32, so callers
            ' needing a number must convert it themselves.
            Return TableUtils.ContentUnitDefinitionIDColumn.DefaultValue

        End Get
    End Property

	'''<summary>
	'''This is a convenience property that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetFieldValue method
	'''</remarks>
    Public Property ContentSection() As System.Int32
        Get
            ' Same GetValue and ToInt32 call as GetContentSectionFieldValue, so the property and
            ' the method always return the same number.
            Return Me.GetValue(TableUtils.ContentSectionColumn).ToInt32

        End Get
        Set(ByVal value As System.Int32)
            ' Unlike the Int64 overload, an Int32 always fits the type the getter reads back.
            Me.SetValue(New ColumnValue(value), TableUtils.ContentSectionColumn)
        End Set
    End Property

	'''<summary>
	'''This is a convenience method that provides access to the existence of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the IsNull method
	'''</remarks>
    Public ReadOnly Property ContentSectionSpecified() As Boolean
        Get
            Dim val As BaseClasses.Data.ColumnValue
            val = Me.GetValue(TableUtils.ContentSectionColumn)
            ' Same Nothing-then-IsNull order as the key check, for the same reason.
            Return (val IsNot Nothing) AndAlso (Not val.IsNull)
        End Get
    End Property

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetDefaultValue method
	'''</remarks>
    Public ReadOnly Property ContentSectionDefault() As String
        Get
            ' Text form of the column default; convert it before comparing with ContentSection.
            Return TableUtils.ContentSectionColumn.DefaultValue

        End Get
    End Property

	'''<summary>
	'''This is a convenience property that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetFieldValue method
	'''</remarks>
    Public Property ContentUnitDescription() As System.String
        Get
            Return Me.GetValue(TableUtils.ContentUnitDescriptionColumn).ToString

        End Get
        Set(ByVal value As System.String)
            ' SetString path; the SetContentUnitDescriptionFieldValue(String) overload instead
            ' uses SetValue with a new ColumnValue.
            Me.SetString(value, TableUtils.ContentUnitDescriptionColumn)
        End Set
    End Property

	'''<summary>
	'''This is a convenience method that provides access to the existence of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the IsNull method
	'''</remarks>
    Public ReadOnly Property ContentUnitDescriptionSpecified() As Boolean
        Get
            Dim val As BaseClasses.Data.ColumnValue
            val = Me.GetValue(TableUtils.ContentUnitDescriptionColumn)
            Return (val IsNot Nothing) AndAlso (Not val.IsNull)
        End Get
    End Property

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetDefaultValue method
	'''</remarks>
    Public ReadOnly Property ContentUnitDescriptionDefault() As String
        Get
            Return TableUtils.ContentUnitDescriptionColumn.DefaultValue

        End Get
    End Property

	'''<summary>
	'''This is a convenience property that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetFieldValue method
	'''</remarks>
    Public Property ContentUnitType() As System.Int32
        Get
            Return Me.GetValue(TableUtils.ContentUnitTypeColumn).ToInt32

        End Get
        Set(ByVal value As System.Int32)
            Me.SetValue(New ColumnValue(value), TableUtils.ContentUnitTypeColumn)
        End Set
    End Property

	'''<summary>
	'''This is a convenience method that provides access to the existence of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the IsNull method
	'''</remarks>
    Public ReadOnly Property ContentUnitTypeSpecified() As Boolean
        Get
            Dim val As BaseClasses.Data.ColumnValue
            val = Me.GetValue(TableUtils.ContentUnitTypeColumn)
            Return (val IsNot Nothing) AndAlso (Not val.IsNull)
        End Get
    End Property

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetDefaultValue method
	'''</remarks>
    Public ReadOnly Property ContentUnitTypeDefault() As String
        Get
            Return TableUtils.ContentUnitTypeColumn.DefaultValue

        End Get
    End Property

	'''<summary>
	'''This is a convenience property that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetFieldValue method
	'''</remarks>
    Public Property OrderBy() As System.Int32
        Get
            ' OrderBy is a column of this record holding its sort position; the property itself
            ' sorts nothing.
            Return Me.GetValue(TableUtils.OrderByColumn).ToInt32

        End Get
        Set(ByVal value As System.Int32)
            Me.SetValue(New ColumnValue(value), TableUtils.OrderByColumn)
        End Set
    End Property

	'''<summary>
	'''This is a convenience method that provides access to the existence of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the IsNull method
	'''</remarks>
    Public ReadOnly Property OrderBySpecified() As Boolean
        Get
            Dim val As BaseClasses.Data.ColumnValue
            val = Me.GetValue(TableUtils.OrderByColumn)
            Return (val IsNot Nothing) AndAlso (Not val.IsNull)
        End Get
    End Property

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetDefaultValue method
	'''</remarks>
    Public ReadOnly Property OrderByDefault() As String
        Get
            Return TableUtils.OrderByColumn.DefaultValue

        End Get
    End Property

	'''<summary>
	'''This is a convenience property that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetFieldValue method
	'''</remarks>
    Public Property IndexPageLocation() As System.String
        Get
            Return Me.GetValue(TableUtils.IndexPageLocationColumn).ToString

        End Get
        Set(ByVal value As System.String)
            ' SetString path, unlike SetIndexPageLocationFieldValue(String), which builds a
            ' ColumnValue and calls SetValue.
            Me.SetString(value, TableUtils.IndexPageLocationColumn)
        End Set
    End Property

	'''<summary>
	'''This is a convenience method that provides access to the existence of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the IsNull method
	'''</remarks>
    Public ReadOnly Property IndexPageLocationSpecified() As Boolean
        Get
            Dim val As BaseClasses.Data.ColumnValue
            val = Me.GetValue(TableUtils.IndexPageLocationColumn)
            Return (val IsNot Nothing) AndAlso (Not val.IsNull)
        End Get
    End Property

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetDefaultValue method
	'''</remarks>
    Public ReadOnly Property IndexPageLocationDefault() As String
        Get
            Return TableUtils.IndexPageLocationColumn.DefaultValue

        End Get
    End Property

	'''<summary>
	'''This is a convenience property that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetFieldValue method
	'''</remarks>
    Public Property StoryPageLocation() As System.String
        Get
            Return Me.GetValue(TableUtils.StoryPageLocationColumn).ToString

        End Get
        Set(ByVal value As System.String)
            ' SetString path, unlike SetStoryPageLocationFieldValue(String), which builds a
            ' ColumnValue and calls SetValue.
            Me.SetString(value, TableUtils.StoryPageLocationColumn)
        End Set
    End Property

	'''<summary>
	'''This is a convenience method that provides access to the existence of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the IsNull method
	'''</remarks>
    Public ReadOnly Property StoryPageLocationSpecified() As Boolean
        Get
            Dim val As BaseClasses.Data.ColumnValue
            val = Me.GetValue(TableUtils.StoryPageLocationColumn)
            Return (val IsNot Nothing) AndAlso (Not val.IsNull)
        End Get
    End Property

	'''<summary>
	'''This is a convenience method that provides direct access to the value of the associated field
	'''</summary>
	'''<remarks>
	'''This property wraps the GetDefaultValue method
	'''</remarks>
    Public ReadOnly Property StoryPageLocationDefault() As String
        Get
            Return TableUtils.StoryPageLocationColumn.DefaultValue

        End Get
    End Property


#End Region

#Region "Convenience methods to get the values of One-to-Many relationships"


#End Region

#Region "Convenience methods to get Many-to-Many related records"


#End Region


#Region "Class Specific Code"




#End Region

    End Class

#End Region

End Namespace
