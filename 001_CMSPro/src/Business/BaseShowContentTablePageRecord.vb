Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Imports CMSPro.Business

Namespace Business

''' <summary>
''' The generated superclass for the <see cref="ShowContentTablePageRecord"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="ShowContentTablePageQuery"></see> class.
''' </remarks>
''' <seealso cref="ShowContentTablePageQuery"></seealso>
''' <seealso cref="ShowContentTablePageRecord"></seealso>

<System.SerializableAttribute()> _
Public Class BaseShowContentTablePageRecord
	Inherits VirtualRecord

	''' <summary>
	''' Shared, so every view record uses the same ShowContentTablePageQuery instance, and it is not
	''' written out when a record is serialized.
	''' </summary>
	Public Shared ReadOnly TableUtils As ShowContentTablePageQuery = ShowContentTablePageQuery.Instance


#Region "Constructors"

	''' <summary>
	''' MyBase.New has to be the first statement, so LoadInnerRecords always runs after the record
	''' is bound to TableUtils.
	''' </summary>
	Protected Sub New()
		MyBase.New(TableUtils)
		' Inner records load on every construction, including each new empty record.
		Me.LoadInnerRecords()
	End Sub

	''' <summary>
	''' Public, unlike the table record constructors, so any VirtualRecord can be wrapped. Inner
	''' records are loaded again for the new instance.
	''' </summary>
	Public Sub New(ByVal record As VirtualRecord)
		MyBase.New(record, TableUtils)
		Me.LoadInnerRecords()
	End Sub


#End Region

#Region "Convenience methods to get/set values of fields"

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetSectionName_ContentSectionsValue() As ColumnValue
		' The raw value can be Nothing or null. SectionName_ContentSectionsSpecified tests both.
		Return Me.GetValue(TableUtils.SectionName_ContentSectionsColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Function GetSectionName_ContentSectionsFieldValue() As String
		Return CType(Me.GetValue(TableUtils.SectionName_ContentSectionsColumn).ToString(), String)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' This method is used internally by the LoadFromDataSet method
	''' </remarks>
	Public Sub SetSectionName_ContentSectionsFieldValue(ByVal val As ColumnValue)
		' Stores the ColumnValue unchanged, without the SetString path the property setter uses.
		Me.SetValue(val, TableUtils.SectionName_ContentSectionsColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <param name="val">The new value.</param>
	''' <remarks>
	''' Use null to set the value to null.  Since this is a non-nullable field, if a null value is passed in, the field value will
	''' be set to an appropriate default value.
	''' </remarks>
	Public Sub SetSectionName_ContentSectionsFieldValue(ByVal val As String)
		' Wraps the string directly, while the SectionName_ContentSections setter calls SetString.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.SectionName_ContentSectionsColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetContentSectionID_ContentSectionsValue() As ColumnValue
		Return Me.GetValue(TableUtils.ContentSectionID_ContentSectionsColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Function GetContentSectionID_ContentSectionsFieldValue() As Integer
		' This class has no set method for ContentSectionID_ContentSections. Only the property
		' setter writes it.
		Return CType(Me.GetValue(TableUtils.ContentSectionID_ContentSectionsColumn).ToInt32(), Integer)
	End Function


	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetProjectID_ContentSectionsValue() As ColumnValue
		Return Me.GetValue(TableUtils.ProjectID_ContentSectionsColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Function GetProjectID_ContentSectionsFieldValue() As Integer
		Return CType(Me.GetValue(TableUtils.ProjectID_ContentSectionsColumn).ToInt32(), Integer)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' This method is used internally by the LoadFromDataSet method
	''' </remarks>
	Public Sub SetProjectID_ContentSectionsFieldValue(ByVal val As ColumnValue)
		Me.SetValue(val, TableUtils.ProjectID_ContentSectionsColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' Use null to set the value to null.  Since this is a non-nullable field, if a null value is passed in, the field value will
	''' be set to an appropriate default value.
	''' </remarks>
	Public Sub SetProjectID_ContentSectionsFieldValue(ByVal val As String)
		' String input goes through SetString. The numeric overloads wrap the value directly.
		Me.SetString(val, TableUtils.ProjectID_ContentSectionsColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetProjectID_ContentSectionsFieldValue(ByVal val As Double)
		' Stored as a Double and read back through ToInt32.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ProjectID_ContentSectionsColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetProjectID_ContentSectionsFieldValue(ByVal val As Decimal)
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ProjectID_ContentSectionsColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetProjectID_ContentSectionsFieldValue(ByVal val As Long)
		' Among the numeric overloads, Long is the narrowest widening target for an Integer
		' argument. Reads still go through ToInt32.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ProjectID_ContentSectionsColumn)
	End Sub

#End Region

#Region "Convenience methods to get field names"

	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Property SectionName_ContentSections() As String
		Get
			Return Me.GetValue(TableUtils.SectionName_ContentSectionsColumn).ToString()
		End Get
		Set(ByVal value As String)
			Me.SetString(value, TableUtils.SectionName_ContentSectionsColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property SectionName_ContentSectionsSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.SectionName_ContentSectionsColumn)
			' Only Nothing and a null value give False. Every other stored value gives True.
			If val Is Nothing OrElse val.IsNull Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	''' <summary>
	''' This is a convenience property that provides access to the default value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public ReadOnly Property SectionName_ContentSectionsDefault As String
		Get
			Return TableUtils.SectionName_ContentSectionsColumn.DefaultValue
		End Get
	End Property


	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Property ContentSectionID_ContentSections() As Integer
		Get
			Return Me.GetValue(TableUtils.ContentSectionID_ContentSectionsColumn).ToInt32()
		End Get
		Set(ByVal value As Integer)
			' The only path in this class that writes the section ID.
			Dim colValue As ColumnValue = New ColumnValue(value)
			Me.SetValue(colValue, TableUtils.ContentSectionID_ContentSectionsColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property ContentSectionID_ContentSectionsSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.ContentSectionID_ContentSectionsColumn)
			If val Is Nothing OrElse val.IsNull Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	''' <summary>
	''' This is a convenience property that provides access to the default value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public ReadOnly Property ContentSectionID_ContentSectionsDefault As String
		Get
			' Returned as a string even though the field is Integer.
			Return TableUtils.ContentSectionID_ContentSectionsColumn.DefaultValue
		End Get
	End Property


	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Property ProjectID_ContentSections() As Integer
		Get
			Return Me.GetValue(TableUtils.ProjectID_ContentSectionsColumn).ToInt32()
		End Get
		Set(ByVal value As Integer)
			Dim colValue As ColumnValue = New ColumnValue(value)
			Me.SetValue(colValue, TableUtils.ProjectID_ContentSectionsColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property ProjectID_ContentSectionsSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.ProjectID_ContentSectionsColumn)
			If val Is Nothing OrElse val.IsNull Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	''' <summary>
	''' This is a convenience property that provides access to the default value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public ReadOnly Property ProjectID_ContentSectionsDefault As String
		Get
			' Returned as a string even though the field is Integer, so callers convert it
			' themselves.
			Return TableUtils.ProjectID_ContentSectionsColumn.DefaultValue
		End Get
	End Property


#End Region

End Class

End Namespace
