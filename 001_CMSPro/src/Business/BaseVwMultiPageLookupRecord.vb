' Wraps one keyless record of the table described by VwMultiPageLookupView and gives typed read
' and write access to its five columns: Body, DateStamp, ContentUnitDefinitionID, ContentUnitID
' and StoryOrder. Every accessor uses the shared TableUtils instance to pick the column object,
' then hands off to the KeylessRecord GetValue, SetValue or SetString methods, so the base class
' holds all row state. Each column offers a raw ColumnValue getter, a converted getter, overloaded
' setters, a typed property, a Specified flag and a Default string. A second class in the Data
' namespace only forwards its two constructors to a stored-procedure SQL Server adapter.
Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlTypes

Imports BaseClasses
Imports BaseClasses.Data

#Region "VwMultiPageLookupRecord Class"

Namespace Business
<Serializable()> _
Public Class BaseVwMultiPageLookupRecord
	Inherits BaseClasses.Data.KeylessRecord

	''' <summary>
	''' Shared column definitions used by every instance and every accessor below; as a shared field
	''' initializer it is set before any constructor runs, so the constructors can pass it to the
	''' base class.
	''' </summary>
	Public Shared ReadOnly TableUtils As VwMultiPageLookupView = VwMultiPageLookupView.Instance

	' Constructors

	Protected Sub New() 
		' Protected, so records are created only through subclasses; ties the new record to the
		' shared column definitions.
		MyBase.New(TableUtils)
	End Sub
	
	Protected Sub New(ByVal record As KeylessRecord) 
		' Builds this record around an existing KeylessRecord, again tied to the shared TableUtils
		' so column lookups match the other constructor.
		MyBase.New(record, TableUtils)
	End Sub

	' Convenience methods to get/set values of fields
	Public Function GetBodyValue() As ColumnValue
		' Returns the raw ColumnValue so callers can test IsNull before converting; the FieldValue
		' variant below converts at once.
		Return MyBase.GetValue(TableUtils.BodyColumn)
	End Function
	Public Function GetBodyFieldValue() As String
		' Converts with ToString; check BodySpecified first if an unset value must be told apart
		' from text.
		Return MyBase.GetValue(TableUtils.BodyColumn).ToString()
	End Function
	
	Public Sub SetBodyFieldValue(ByVal val As ColumnValue)
		MyBase.SetValue(val, TableUtils.BodyColumn)
	End Sub

	Public Sub SetBodyFieldValue(ByVal val As String)
		' Wraps the string in a ColumnValue, whereas the Body property setter passes the string to
		' SetString instead.
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.BodyColumn)
	End Sub

	Public Function GetDateStampValue() As ColumnValue
		Return MyBase.GetValue(TableUtils.DateStampColumn)
	End Function
	Public Function GetDateStampFieldValue() As Date
		' Converts to Date with ToDateTime and has no null guard of its own; check
		' DateStampSpecified first when the column may be null.
		Return MyBase.GetValue(TableUtils.DateStampColumn).ToDateTime()
	End Function
	
	Public Sub SetDateStampFieldValue(ByVal val As ColumnValue)
		MyBase.SetValue(val, TableUtils.DateStampColumn)
	End Sub

	Public Sub SetDateStampFieldValue(ByVal val As String)
		' String input goes through SetString, which leaves turning the text into a date to the
		' base class.
		MyBase.SetString(val, TableUtils.DateStampColumn)
	End Sub


	Public Sub SetDateStampFieldValue(ByVal val As Date)
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.DateStampColumn)
	End Sub

	Public Function GetContentUnitDefinitionIDValue() As ColumnValue
		Return MyBase.GetValue(TableUtils.ContentUnitDefinitionIDColumn)
	End Function
	Public Function GetContentUnitDefinitionIDFieldValue() As Integer
		' The integer columns are always read through ToInt32, whichever numeric overload was used
		' to set them.
		Return MyBase.GetValue(TableUtils.ContentUnitDefinitionIDColumn).ToInt32()
	End Function
	
	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As ColumnValue)
		MyBase.SetValue(val, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As String)
		MyBase.SetString(val, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As Double)
		' Double, Decimal and Long overloads wrap the value unchanged in a ColumnValue; no range
		' check happens here, so narrowing to the Int32 read by the getter is left to ColumnValue.
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As Decimal)
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As Long)
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	Public Function GetContentUnitIDValue() As ColumnValue
		Return MyBase.GetValue(TableUtils.ContentUnitIDColumn)
	End Function
	Public Function GetContentUnitIDFieldValue() As Integer
		Return MyBase.GetValue(TableUtils.ContentUnitIDColumn).ToInt32()
	End Function
	
	Public Sub SetContentUnitIDFieldValue(ByVal val As ColumnValue)
		MyBase.SetValue(val, TableUtils.ContentUnitIDColumn)
	End Sub

	Public Sub SetContentUnitIDFieldValue(ByVal val As String)
		MyBase.SetString(val, TableUtils.ContentUnitIDColumn)
	End Sub

	Public Sub SetContentUnitIDFieldValue(ByVal val As Double)
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.ContentUnitIDColumn)
	End Sub

	Public Sub SetContentUnitIDFieldValue(ByVal val As Decimal)
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.ContentUnitIDColumn)
	End Sub

	Public Sub SetContentUnitIDFieldValue(ByVal val As Long)
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.ContentUnitIDColumn)
	End Sub

	Public Function GetStoryOrderValue() As ColumnValue
		Return MyBase.GetValue(TableUtils.StoryOrderColumn)
	End Function
	Public Function GetStoryOrderFieldValue() As Integer
		Return MyBase.GetValue(TableUtils.StoryOrderColumn).ToInt32()
	End Function
	
	Public Sub SetStoryOrderFieldValue(ByVal val As ColumnValue)
		MyBase.SetValue(val, TableUtils.StoryOrderColumn)
	End Sub

	Public Sub SetStoryOrderFieldValue(ByVal val As String)
		MyBase.SetString(val, TableUtils.StoryOrderColumn)
	End Sub

	Public Sub SetStoryOrderFieldValue(ByVal val As Double)
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.StoryOrderColumn)
	End Sub

	Public Sub SetStoryOrderFieldValue(ByVal val As Decimal)
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.StoryOrderColumn)
	End Sub

	Public Sub SetStoryOrderFieldValue(ByVal val As Long)
		Dim colValue As ColumnValue = New ColumnValue(val)
		MyBase.SetValue(colValue, TableUtils.StoryOrderColumn)
	End Sub

	' Convenience properties to get/set values of fields and to test if fields have been initialized
	Public Property Body() As String
		Get
			' The property forms mirror the method pairs: the getter converts like
			' GetBodyFieldValue, and the setter uses SetString.
			Return MyBase.GetValue(TableUtils.BodyColumn).ToString()
		End Get
		Set(ByVal val As String)
			MyBase.SetString(val, TableUtils.BodyColumn)
		End Set
	End Property

	Public ReadOnly Property BodySpecified() As Boolean
		Get
			Dim val As ColumnValue = MyBase.GetValue(TableUtils.BodyColumn)
			
			' A missing ColumnValue and a database null both count as not specified, so an unset
			' column yields False.
			If val Is Nothing OrElse val.IsNull Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	Public ReadOnly Property BodyDefault As String
		Get
			' Returns the column's declared default as a string; the Date and Integer columns
			' below return their defaults as strings too.
			Return TableUtils.BodyColumn.DefaultValue
		End Get
	End Property


	Public Property DateStamp() As Date
		Get
			Return MyBase.GetValue(TableUtils.DateStampColumn).ToDateTime()
		End Get
		Set(ByVal val As Date)
			' The property setter wraps the Date directly, while SetDateStampFieldValue(String)
			' goes through SetString.
			Dim colValue As ColumnValue = New ColumnValue(val)
			MyBase.SetValue(colValue, TableUtils.DateStampColumn)
		End Set
	End Property

	Public ReadOnly Property DateStampSpecified() As Boolean
		Get
			Dim val As ColumnValue = MyBase.GetValue(TableUtils.DateStampColumn)
			
			If val Is Nothing OrElse val.IsNull Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	Public ReadOnly Property DateStampDefault As String
		Get
			Return TableUtils.DateStampColumn.DefaultValue
		End Get
	End Property


	Public Property ContentUnitDefinitionID() As Integer
		Get
			Return MyBase.GetValue(TableUtils.ContentUnitDefinitionIDColumn).ToInt32()
		End Get
		Set(ByVal val As Integer)
			Dim colValue As ColumnValue = New ColumnValue(val)
			MyBase.SetValue(colValue, TableUtils.ContentUnitDefinitionIDColumn)
		End Set
	End Property

	Public ReadOnly Property ContentUnitDefinitionIDSpecified() As Boolean
		Get
			Dim val As ColumnValue = MyBase.GetValue(TableUtils.ContentUnitDefinitionIDColumn)
			
			' Same null test as BodySpecified; check it before reading ContentUnitDefinitionID,
			' since that getter converts with ToInt32 and has no null guard of its own.
			If val Is Nothing OrElse val.IsNull Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	Public ReadOnly Property ContentUnitDefinitionIDDefault As String
		Get
			Return TableUtils.ContentUnitDefinitionIDColumn.DefaultValue
		End Get
	End Property


	Public Property ContentUnitID() As Integer
		Get
			Return MyBase.GetValue(TableUtils.ContentUnitIDColumn).ToInt32()
		End Get
		Set(ByVal val As Integer)
			Dim colValue As ColumnValue = New ColumnValue(val)
			MyBase.SetValue(colValue, TableUtils.ContentUnitIDColumn)
		End Set
	End Property

	Public ReadOnly Property ContentUnitIDSpecified() As Boolean
		Get
			Dim val As ColumnValue = MyBase.GetValue(TableUtils.ContentUnitIDColumn)
			
			If val Is Nothing OrElse val.IsNull Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	Public ReadOnly Property ContentUnitIDDefault As String
		Get
			Return TableUtils.ContentUnitIDColumn.DefaultValue
		End Get
	End Property


	Public Property StoryOrder() As Integer
		Get
			Return MyBase.GetValue(TableUtils.StoryOrderColumn).ToInt32()
		End Get
		Set(ByVal val As Integer)
			Dim colValue As ColumnValue = New ColumnValue(val)
			MyBase.SetValue(colValue, TableUtils.StoryOrderColumn)
		End Set
	End Property

	Public ReadOnly Property StoryOrderSpecified() As Boolean
		Get
			Dim val As ColumnValue = MyBase.GetValue(TableUtils.StoryOrderColumn)
			
			If val Is Nothing OrElse val.IsNull Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	Public ReadOnly Property StoryOrderDefault As String
		Get
			' The default comes back as text from the column definition, so callers must convert
			' it to an Integer themselves.
			Return TableUtils.StoryOrderColumn.DefaultValue
		End Get
	End Property


End Class
End Namespace

#End Region  'VwMultiPageLookupRecord Class

#Region "VwMultiPageLookupView Base Class"

Namespace Data
''' <summary>
''' Adds no members of its own; all query behavior comes from StoredProceduresSQLServerAdapter, and
''' its constructors only forward.
''' </summary>
Public Class BaseContentUnitTypesSqlTable
    Inherits BaseClasses.Data.SqlProvider.StoredProceduresSQLServerAdapter

#Region "Constructors"
	
	Public Sub New()
		MyBase.New()
	End Sub
	
	''' <summary>
	''' Forwards both names unchanged to the adapter's base constructor; the parameterless
	''' constructor relies on the base class instead.
	''' </summary>
	Public Sub New(ByVal connectionName As String, ByVal applicationName As String)
		MyBase.New(connectionName, applicationName)
	End Sub
#End Region
	
End Class
End Namespace

#End Region  'VwMultiPageLookupView Base Class
