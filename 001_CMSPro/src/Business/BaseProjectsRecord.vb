Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Imports CMSPro.Business

Namespace Business

''' <summary>
''' The generated superclass for the <see cref="ProjectsRecord"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="ProjectsTable"></see> class.
''' </remarks>
''' <seealso cref="ProjectsTable"></seealso>
''' <seealso cref="ProjectsRecord"></seealso>

<System.SerializableAttribute()> _
Public Class BaseProjectsRecord
	Inherits PrimaryKeyRecord

	''' <summary>
	''' Shared, so every record of this class uses the same ProjectsTable instance, and it is not
	''' written out when a record is serialized. A shared field is set before any instance
	''' constructor runs, so the constructors below can pass it to the base class.
	''' </summary>
	Public Shared ReadOnly TableUtils As ProjectsTable = ProjectsTable.Instance


#Region "Constructors"

	''' <summary>
	''' Protected, so new records come from ProjectsTable or a subclass. The record starts bound to
	''' the projects column set.
	''' </summary>
	Protected Sub New()
		MyBase.New(TableUtils)
	End Sub

	''' <summary>
	''' Passes TableUtils along with the source record, so the new record uses the projects column
	''' set.
	''' </summary>
	Protected Sub New(ByVal record As PrimaryKeyRecord)
		MyBase.New(record, TableUtils)
	End Sub


#End Region

#Region "Convenience methods to get/set values of fields"

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetProjectIDValue() As ColumnValue
		' Returns the raw ColumnValue. It may be Nothing or null, as the Specified properties
		' check, so test ProjectIDSpecified before converting it.
		Return Me.GetValue(TableUtils.ProjectIDColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Function GetProjectIDFieldValue() As Integer
		' This class has no SetProjectIDFieldValue. The ID is written only through the ProjectID
		' property setter.
		Return CType(Me.GetValue(TableUtils.ProjectIDColumn).ToInt32(), Integer)
	End Function


	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetProjectNameValue() As ColumnValue
		Return Me.GetValue(TableUtils.ProjectNameColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Function GetProjectNameFieldValue() As String
		Return CType(Me.GetValue(TableUtils.ProjectNameColumn).ToString(), String)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' This method is used internally by the LoadFromDataSet method
	''' </remarks>
	Public Sub SetProjectNameFieldValue(ByVal val As ColumnValue)
		' Stores the ColumnValue as given. Unlike the ProjectName property setter, it does not go
		' through SetString.
		Me.SetValue(val, TableUtils.ProjectNameColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <param name="val">The new value.</param>
	''' <remarks>
	''' Use null to set the value to null.  Since this is a non-nullable field, if a null value is passed in, the field value will
	''' be set to an appropriate default value.
	''' </remarks>
	Public Sub SetProjectNameFieldValue(ByVal val As String)
		' Wraps the string in a ColumnValue directly, while the ProjectName setter calls
		' SetString. When you change how names are stored, change both paths.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ProjectNameColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetCMSHeadingValue() As ColumnValue
		Return Me.GetValue(TableUtils.CMSHeadingColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Function GetCMSHeadingFieldValue() As String
		Return CType(Me.GetValue(TableUtils.CMSHeadingColumn).ToString(), String)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' This method is used internally by the LoadFromDataSet method
	''' </remarks>
	Public Sub SetCMSHeadingFieldValue(ByVal val As ColumnValue)
		Me.SetValue(val, TableUtils.CMSHeadingColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <param name="val">The new value.</param>
	''' <remarks>
	''' Use null to set the value to null.  Since this is a non-nullable field, if a null value is passed in, the field value will
	''' be set to an appropriate default value.
	''' </remarks>
	Public Sub SetCMSHeadingFieldValue(ByVal val As String)
		' Same direct ColumnValue path as SetProjectNameFieldValue(String). The CMSHeading setter
		' uses SetString instead.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.CMSHeadingColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetProjectURLValue() As ColumnValue
		Return Me.GetValue(TableUtils.ProjectURLColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Function GetProjectURLFieldValue() As String
		Return CType(Me.GetValue(TableUtils.ProjectURLColumn).ToString(), String)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' This method is used internally by the LoadFromDataSet method
	''' </remarks>
	Public Sub SetProjectURLFieldValue(ByVal val As ColumnValue)
		Me.SetValue(val, TableUtils.ProjectURLColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <param name="val">The new value.</param>
	''' <remarks>
	''' Use null to set the value to null.  Since this is a non-nullable field, if a null value is passed in, the field value will
	''' be set to an appropriate default value.
	''' </remarks>
	Public Sub SetProjectURLFieldValue(ByVal val As String)
		' The URL is stored through a ColumnValue here but through SetString in the ProjectURL
		' setter. Keep the two in step.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ProjectURLColumn)
	End Sub

#End Region

#Region "Convenience methods to get field names"

	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Property ProjectID() As Integer
		Get
			' Uses the same ToInt32 read as GetProjectIDFieldValue. Check ProjectIDSpecified first
			' when the value may not be set.
			Return Me.GetValue(TableUtils.ProjectIDColumn).ToInt32()
		End Get
		Set(ByVal value As Integer)
			' The only path in this class that writes the ID.
			Dim colValue As ColumnValue = New ColumnValue(value)
			Me.SetValue(colValue, TableUtils.ProjectIDColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property ProjectIDSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.ProjectIDColumn)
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
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public ReadOnly Property ProjectIDDefault As String
		Get
			' Returned as a string even though the field is Integer, so callers convert it
			' themselves.
			Return TableUtils.ProjectIDColumn.DefaultValue
		End Get
	End Property


	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Property ProjectName() As String
		Get
			Return Me.GetValue(TableUtils.ProjectNameColumn).ToString()
		End Get
		Set(ByVal value As String)
			' Goes through SetString rather than building a ColumnValue as
			' SetProjectNameFieldValue(String) does.
			Me.SetString(value, TableUtils.ProjectNameColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property ProjectNameSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.ProjectNameColumn)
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
	Public ReadOnly Property ProjectNameDefault As String
		Get
			Return TableUtils.ProjectNameColumn.DefaultValue
		End Get
	End Property


	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Property CMSHeading() As String
		Get
			Return Me.GetValue(TableUtils.CMSHeadingColumn).ToString()
		End Get
		Set(ByVal value As String)
			' Goes through SetString, unlike SetCMSHeadingFieldValue(String).
			Me.SetString(value, TableUtils.CMSHeadingColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property CMSHeadingSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.CMSHeadingColumn)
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
	Public ReadOnly Property CMSHeadingDefault As String
		Get
			Return TableUtils.CMSHeadingColumn.DefaultValue
		End Get
	End Property


	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Property ProjectURL() As String
		Get
			Return Me.GetValue(TableUtils.ProjectURLColumn).ToString()
		End Get
		Set(ByVal value As String)
			' Goes through SetString, unlike SetProjectURLFieldValue(String).
			Me.SetString(value, TableUtils.ProjectURLColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property ProjectURLSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.ProjectURLColumn)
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
	Public ReadOnly Property ProjectURLDefault As String
		Get
			Return TableUtils.ProjectURLColumn.DefaultValue
		End Get
	End Property


#End Region

End Class

End Namespace
