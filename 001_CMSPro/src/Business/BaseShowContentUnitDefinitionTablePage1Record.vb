Imports System.ComponentModel

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Namespace Business

''' <summary>
'''  The generated superclass for the <see cref="ShowContentUnitDefinitionTablePage1Record"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  
''' This class contains the all the data of one ContentUnitDefinition row.
''' </remarks>
''' <seealso cref="ShowContentUnitDefinitionTablePage1Record"></seealso>
<SerializableAttribute()> _
Public Class BaseShowContentUnitDefinitionTablePage1Record
	Inherits VirtualRecord

	''' <summary>
	''' This is a convenience instance of the TableUtils class.
	''' </summary>
	Public Shared Shadows ReadOnly TableUtils As ShowContentUnitDefinitionTablePage1Query = ShowContentUnitDefinitionTablePage1Query.Instance

	''' <summary>
	''' This constructor will initialize the record to contain all the columns and 
	''' it will initialize all the data values to null.
	''' </summary>
	Protected Sub New()
		' Both constructors hand the shared TableUtils to the base before LoadInnerRecords runs,
		' so the column set is known when inner records load.
		MyBase.New(ShowContentUnitDefinitionTablePage1Record.TableUtils)
		Me.LoadInnerRecords()
	End Sub

	''' <summary>
	''' This constructor will initialize the record based on values taken from another record.
	''' </summary>
	''' <param name="record">Another record</param>
	''' <remarks>The field values are copied from the other record.</remarks>
	Public Sub New(ByVal record As VirtualRecord)
		' Field values are copied from record, and inner records are then loaded the same way as
		' for a new record.
		MyBase.New(record, ShowContentUnitDefinitionTablePage1Record.TableUtils)
		Me.LoadInnerRecords()
	End Sub

	''' <summary>
	''' Get a copy of the ColumnValue instance.
	''' </summary>
	''' <returns>The complete ColumnValue object.</returns>
	''' <remarks>This would be used to get the column value and its associated metadata.</remarks>
	Public Function GetContentUnitDescription_ContentUnitDefinitionValue() As ColumnValue
		Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDescription_ContentUnitDefinitionColumn)
	End Function

	''' <summary>
	''' Get a copy of the actual field value.
	''' </summary>
	''' <returns>The underlying value for the field</returns>
	Public Function GetContentUnitDescription_ContentUnitDefinitionFieldValue() As String
		' GetValue can return Nothing, as the Specified properties show, and this call then
		' throws. Check the matching Specified property before using the plain-typed getters and
		' properties.
		Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDescription_ContentUnitDefinitionColumn).ToString()
	End Function

	''' <summary>
	''' Set the ColumnValue to the specified value
	''' </summary>
	''' <param name="val">The new ColumnValue instance.</param>
	''' <remarks>This would be used to manipulate the metadata assocated with the column.</remarks>
	Public Sub SetContentUnitDescription_ContentUnitDefinitionFieldValue(ByVal val As ColumnValue)
		Me.SetValue(val, ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDescription_ContentUnitDefinitionColumn)
	End Sub

	''' <summary>
	''' Set the FieldValue to the specified value
	''' </summary>
	''' <param name="val">The new value.</param>
	Public Sub SetContentUnitDescription_ContentUnitDefinitionFieldValue(ByVal val As String)
		Dim colValue As New ColumnValue(val)
		Me.SetValue(colValue, ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDescription_ContentUnitDefinitionColumn)
	End Sub

	''' <summary>
	''' Get a copy of the ColumnValue instance.
	''' </summary>
	''' <returns>The complete ColumnValue object.</returns>
	''' <remarks>This would be used to get the column value and its associated metadata.</remarks>
	Public Function GetContentSection_ContentUnitDefinitionValue() As ColumnValue
		Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn)
	End Function

	''' <summary>
	''' Get a copy of the actual field value.
	''' </summary>
	''' <returns>The underlying value for the field</returns>
	Public Function GetContentSection_ContentUnitDefinitionFieldValue() As Integer
		Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn).ToInt32()
	End Function

	''' <summary>
	''' Set the ColumnValue to the specified value
	''' </summary>
	''' <param name="val">The new ColumnValue instance.</param>
	''' <remarks>This would be used to manipulate the metadata assocated with the column.</remarks>
	Public Sub SetContentSection_ContentUnitDefinitionFieldValue(ByVal val As ColumnValue)
		Me.SetValue(val, ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn)
	End Sub

	''' <summary>
	''' Set the FieldValue to the specified value
	''' </summary>
	''' <param name="val">The new value.</param>
	Public Sub SetContentSection_ContentUnitDefinitionFieldValue(ByVal val As String)
		' The string overload goes through SetString, so the column parses the text. The numeric
		' overloads instead wrap the value in a ColumnValue directly.
		Me.SetString(val, ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn)
	End Sub

	''' <summary>
	''' Set the FieldValue to the specified value
	''' </summary>
	''' <param name="val">The new value.</param>
	Public Sub SetContentSection_ContentUnitDefinitionFieldValue(ByVal val As Double)
		' The column is read back with ToInt32, so any Double or Decimal value is converted when
		' read.
		Dim colValue As New ColumnValue(val)
		Me.SetValue(colValue, ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn)
	End Sub

	''' <summary>
	''' Set the FieldValue to the specified value
	''' </summary>
	''' <param name="val">The new value.</param>
	Public Sub SetContentSection_ContentUnitDefinitionFieldValue(ByVal val As Decimal)
		Dim colValue As New ColumnValue(val)
		Me.SetValue(colValue, ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn)
	End Sub

	''' <summary>
	''' Set the FieldValue to the specified value
	''' </summary>
	''' <param name="val">The new value.</param>
	Public Sub SetContentSection_ContentUnitDefinitionFieldValue(ByVal val As Long)
		Dim colValue As New ColumnValue(val)
		Me.SetValue(colValue, ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn)
	End Sub

	''' <summary>
	''' Get a copy of the ColumnValue instance.
	''' </summary>
	''' <returns>The complete ColumnValue object.</returns>
	''' <remarks>This would be used to get the column value and its associated metadata.</remarks>
	Public Function GetContentUnitDefinitionID_ContentUnitDefinitionValue() As ColumnValue
		' The ID columns have only Get methods here, and writing them goes through the
		' ContentUnitDefinitionID_ContentUnitDefinition and ContentSectionID_ContentSections
		' property setters.
		Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDefinitionID_ContentUnitDefinitionColumn)
	End Function

	''' <summary>
	''' Get a copy of the actual field value.
	''' </summary>
	''' <returns>The underlying value for the field</returns>
	Public Function GetContentUnitDefinitionID_ContentUnitDefinitionFieldValue() As Integer
		Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDefinitionID_ContentUnitDefinitionColumn).ToInt32()
	End Function

	''' <summary>
	''' Get a copy of the ColumnValue instance.
	''' </summary>
	''' <returns>The complete ColumnValue object.</returns>
	''' <remarks>This would be used to get the column value and its associated metadata.</remarks>
	Public Function GetContentSectionID_ContentSectionsValue() As ColumnValue
		Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSectionID_ContentSectionsColumn)
	End Function

	''' <summary>
	''' Get a copy of the actual field value.
	''' </summary>
	''' <returns>The underlying value for the field</returns>
	Public Function GetContentSectionID_ContentSectionsFieldValue() As Integer
		Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSectionID_ContentSectionsColumn).ToInt32()
	End Function

	''' <summary>
	''' Get or set the "ContentUnitDescription" column value.
	''' </summary>
	''' <remarks>
	''' ContentUnitDescription
	''' </remarks>
	Public Property ContentUnitDescription_ContentUnitDefinition() As String
		Get
			Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDescription_ContentUnitDefinitionColumn).ToString()
		End Get
		Set(ByVal value As String)
			' The setter parses through SetString, while the getter returns ToString of the stored
			' value.
			Me.SetString(value, ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDescription_ContentUnitDefinitionColumn)
		End Set
	End Property

	''' <summary>
	''' Indicates whether this column has a value or not.
	''' </summary>
	Public ReadOnly Property ContentUnitDescription_ContentUnitDefinitionSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDescription_ContentUnitDefinitionColumn)
			' False covers both a missing ColumnValue and one holding a null.
			If val Is Nothing OrElse val.IsNull Then
				Return False
			End If

			Return True
		End Get
	End Property

	''' <summary>
	''' Get the "ContentUnitDescription" column default value.
	''' </summary>
	''' <remarks>
	''' ContentUnitDescription
	''' </remarks>
	Public ReadOnly Property ContentUnitDescription_ContentUnitDefinitionDefault() As String
		Get
			' The default is returned as a String even for the integer columns below, so callers
			' must convert it themselves.
			Return ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDescription_ContentUnitDefinitionColumn.DefaultValue
		End Get
	End Property

	''' <summary>
	''' Get or set the "ContentSection" column value.
	''' </summary>
	''' <remarks>
	''' The ID of Cont
	''' </remarks>
	Public Property ContentSection_ContentUnitDefinition() As Integer
		Get
			Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn).ToInt32()
		End Get
		Set(ByVal value As Integer)
			' The Integer is wrapped in a ColumnValue directly, with no string parsing.
			Me.SetValue(New ColumnValue(value), ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn)
		End Set
	End Property

	''' <summary>
	''' Indicates whether this column has a value or not.
	''' </summary>
	Public ReadOnly Property ContentSection_ContentUnitDefinitionSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn)
			If val Is Nothing OrElse val.IsNull Then
				Return False
			End If

			Return True
		End Get
	End Property

	''' <summary>
	''' Get the "ContentSection" column default value.
	''' </summary>
	''' <remarks>
	''' The ID of Cont
	''' </remarks>
	Public ReadOnly Property ContentSection_ContentUnitDefinitionDefault() As String
		Get
			Return ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSection_ContentUnitDefinitionColumn.DefaultValue
		End Get
	End Property

	''' <summary>
	''' Get or set the "ContentUnitDefinitionID" column value.
	''' </summary>
	''' <remarks>
	''' ContentUnitDefinitionID
	''' </remarks>
	Public Property ContentUnitDefinitionID_ContentUnitDefinition() As Integer
		Get
			Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDefinitionID_ContentUnitDefinitionColumn).ToInt32()
		End Get
		Set(ByVal value As Integer)
			Me.SetValue(New ColumnValue(value), ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDefinitionID_ContentUnitDefinitionColumn)
		End Set
	End Property

	''' <summary>
	''' Indicates whether this column has a value or not.
	''' </summary>
	Public ReadOnly Property ContentUnitDefinitionID_ContentUnitDefinitionSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDefinitionID_ContentUnitDefinitionColumn)
			If val Is Nothing OrElse val.IsNull Then
				Return False
			End If

			Return True
		End Get
	End Property

	''' <summary>
	''' Get the "ContentUnitDefinitionID" column default value.
	''' </summary>
	''' <remarks>
	''' ContentUnitDefinitionID
	''' </remarks>
	Public ReadOnly Property ContentUnitDefinitionID_ContentUnitDefinitionDefault() As String
		Get
			Return ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentUnitDefinitionID_ContentUnitDefinitionColumn.DefaultValue
		End Get
	End Property

	''' <summary>
	''' Get or set the "ContentSectionID" column value.
	''' </summary>
	''' <remarks>
	''' ContentSectionID
	''' </remarks>
	Public Property ContentSectionID_ContentSections() As Integer
		Get
			' The _ContentSections suffix marks this as a column from the joined sections rows,
			' separate from ContentSection_ContentUnitDefinition.
			Return Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSectionID_ContentSectionsColumn).ToInt32()
		End Get
		Set(ByVal value As Integer)
			Me.SetValue(New ColumnValue(value), ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSectionID_ContentSectionsColumn)
		End Set
	End Property

	''' <summary>
	''' Indicates whether this column has a value or not.
	''' </summary>
	Public ReadOnly Property ContentSectionID_ContentSectionsSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSectionID_ContentSectionsColumn)
			If val Is Nothing OrElse val.IsNull Then
				Return False
			End If

			Return True
		End Get
	End Property

	''' <summary>
	''' Get the "ContentSectionID" column default value.
	''' </summary>
	''' <remarks>
	''' ContentSectionID
	''' </remarks>
	Public ReadOnly Property ContentSectionID_ContentSectionsDefault() As String
		Get
			Return ShowContentUnitDefinitionTablePage1Record.TableUtils.ContentSectionID_ContentSectionsColumn.DefaultValue
		End Get
	End Property
End Class
End Namespace
