' Wraps one row of the content table as a typed record. Every column access goes through the
' shared ContentTable instance in TableUtils, whose column objects are passed to the inherited
' GetValue, SetValue and SetString. Each column follows the same pattern: a raw getter returning
' the ColumnValue, a typed getter, a typed property, a Specified flag, and a Default string taken
' from the column definition. The constructors are protected, so records are built through derived
' types, either empty or from an existing PrimaryKeyRecord. Typed getters convert without a null
' check, so callers test the Specified flag first when a column may be unset.
#Region " Imports "

Imports System

Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

#End Region

Namespace Business

#Region " ContentRecord "

<Serializable()> _
Public Class BaseContentRecord
		Inherits PrimaryKeyRecord
	
#Region " Constructors " 
		''' <summary>
		''' Creates an empty record bound to the content table metadata, and only derived classes
		''' can call it.
		''' </summary>
		Protected Sub New ()
			MyBase.New(TableUtils)	
		End Sub

		''' <summary>
		''' Builds this typed record over an existing record and passes the same table metadata, so
		''' column lookups resolve against ContentTable.
		''' </summary>
		Protected Sub New (ByVal record As PrimaryKeyRecord)
			MyBase.New(record, TableUtils)	
		End Sub

#End Region

#Region " Shared Fields " 
		''' <summary>
		''' This one shared ContentTable is read by both constructors and every accessor; as a
		''' shared ReadOnly field it is set when the type is first used, before any record exists.
		''' </summary>
		Public Shared ReadOnly TableUtils As ContentTable = ContentTable.Instance
#End Region	

#Region " ContentID "

		
		''' <summary>
		''' Returns the raw ColumnValue, which may be Nothing or a null value, so the caller can
		''' tell an unset column from zero.
		''' </summary>
		Public Function GetContentIDValue() As ColumnValue 
			Return MyBase.GetValue(TableUtils.ContentIDColumn)
		End Function
			
		''' <summary>
		''' Converts straight to Int32 with no null check, and calling ToInt32 throws if GetValue
		''' returns Nothing, so check ContentIDSpecified first when the column may be empty.
		''' </summary>
		Public Function GetContentIDFieldValue() As Int32
			Return MyBase.GetValue(TableUtils.ContentIDColumn).ToInt32()
		End Function

		Public Property ContentID() As Int32
			Get
				Return MyBase.GetValue(TableUtils.ContentIDColumn).ToInt32()
				
			End Get
			Set(ByVal Value As Int32)
				MyBase.SetValue(New ColumnValue(Value), TableUtils.ContentIDColumn)
				
			End Set			
		End Property
	
		''' <summary>
		''' True only when a value exists and is not a database null, so a stored zero still counts
		''' as specified.
		''' </summary>
		Public ReadOnly Property ContentIDSpecified() As Boolean
			Get
				Dim val As ColumnValue = MyBase.GetValue(TableUtils.ContentIDColumn)
				if val Is Nothing OrElse val.IsNull Then Return False
				Return True
			End Get
		End Property
	
		''' <summary>
		''' Returns the column definition's default as a string, without converting it to Int32.
		''' </summary>
		Public ReadOnly Property ContentIDDefault() As String
			Get
				Return TableUtils.ContentIDColumn.DefaultValue
			End Get
		End Property 	
	
#End Region	

#Region " ContentUnitID "

		Public Function GetContentUnitIDValue() As ColumnValue 
			Return MyBase.GetValue(TableUtils.ContentUnitIDColumn)
		End Function
			
		Public Function GetContentUnitIDFieldValue() As Int32
			Return MyBase.GetValue(TableUtils.ContentUnitIDColumn).ToInt32()
		End Function

		''' <summary>
		''' In these overloads the ColumnValue form stores the value as given, the String form goes
		''' through SetString, and the Double, Decimal and Long forms wrap the number in a new
		''' ColumnValue.
		''' </summary>
		Public Sub SetContentUnitIDFieldValue(ByVal val As ColumnValue)
			MyBase.SetValue(val, TableUtils.ContentUnitIDColumn)
		End Sub

		Public Sub SetContentUnitIDFieldValue(ByVal val As String)
			MyBase.SetString(val, TableUtils.ContentUnitIDColumn)
		End Sub

		Public Sub SetContentUnitIDFieldValue(ByVal val As Double)
			MyBase.SetValue(New ColumnValue(val), TableUtils.ContentUnitIDColumn)
		End Sub

		Public Sub SetContentUnitIDFieldValue(ByVal val As Decimal)
			MyBase.SetValue(New ColumnValue(val), TableUtils.ContentUnitIDColumn)
		End Sub

		Public Sub SetContentUnitIDFieldValue(ByVal val As Long)
			MyBase.SetValue(New ColumnValue(val), TableUtils.ContentUnitIDColumn)
		End Sub

		Public Property ContentUnitID() As Int32
			Get
				Return MyBase.GetValue(TableUtils.ContentUnitIDColumn).ToInt32()
			End Get
			Set(ByVal Value As Int32)
				MyBase.SetValue(New ColumnValue(Value), TableUtils.ContentUnitIDColumn)
			End Set			
		End Property
	
		Public ReadOnly Property ContentUnitIDSpecified() As Boolean
			Get
				Dim val As ColumnValue = MyBase.GetValue(TableUtils.ContentUnitIDColumn)
				if val Is Nothing OrElse val.IsNull Then Return False
				Return True
			End Get
		End Property
	
		Public ReadOnly Property ContentUnitIDDefault() As String
			Get
				Return TableUtils.ContentUnitIDColumn.DefaultValue
			End Get
		End Property 	

#End Region	

#Region " Body "

		Public Function GetBodyValue() As ColumnValue 
			Return MyBase.GetValue(TableUtils.BodyColumn)
		End Function
			
		''' <summary>
		''' Uses ToString on the ColumnValue and has the same null caveat as the integer getters.
		''' </summary>
		Public Function GetBodyFieldValue() As String
			Return MyBase.GetValue(TableUtils.BodyColumn).ToString()
		End Function

		Public Sub SetBodyFieldValue(ByVal val As ColumnValue)
			MyBase.SetValue(val, TableUtils.BodyColumn)
		End Sub

		''' <summary>
		''' The Body property setter calls SetString, but this overload wraps the string in a
		''' ColumnValue and calls SetValue, so the two paths reach the base class differently.
		''' </summary>
		Public Sub SetBodyFieldValue(ByVal val As String)
			MyBase.SetValue(New ColumnValue(val), TableUtils.BodyColumn)
		End Sub

		Public Property Body() As String
			Get
				Return MyBase.GetValue(TableUtils.BodyColumn).ToString()
			End Get
			Set(ByVal Value As String)
				MyBase.SetString(Value, TableUtils.BodyColumn)
			End Set			
		End Property
	
		Public ReadOnly Property BodySpecified() As Boolean
			Get
				Dim val As ColumnValue = MyBase.GetValue(TableUtils.BodyColumn)
				if val Is Nothing OrElse val.IsNull Then Return False
				Return True
			End Get
		End Property
	
		Public ReadOnly Property BodyDefault() As String
			Get
				Return TableUtils.BodyColumn.DefaultValue
			End Get
		End Property 	

#End Region	

#Region " StoryOrder "

		Public Function GetStoryOrderValue() As ColumnValue 
			Return MyBase.GetValue(TableUtils.StoryOrderColumn)
		End Function
			
		Public Function GetStoryOrderFieldValue() As Int32
			Return MyBase.GetValue(TableUtils.StoryOrderColumn).ToInt32()
		End Function

		Public Sub SetStoryOrderFieldValue(ByVal val As ColumnValue)
			MyBase.SetValue(val, TableUtils.StoryOrderColumn)
		End Sub

		Public Sub SetStoryOrderFieldValue(ByVal val As String)
			MyBase.SetString(val, TableUtils.StoryOrderColumn)
		End Sub

		Public Sub SetStoryOrderFieldValue(ByVal val As Double)
			MyBase.SetValue(New ColumnValue(val), TableUtils.StoryOrderColumn)
		End Sub

		Public Sub SetStoryOrderFieldValue(ByVal val As Decimal)
			MyBase.SetValue(New ColumnValue(val), TableUtils.StoryOrderColumn)
		End Sub

		Public Sub SetStoryOrderFieldValue(ByVal val As Long)
			MyBase.SetValue(New ColumnValue(val), TableUtils.StoryOrderColumn)
		End Sub

		''' <summary>
		''' Read and written as Int32, although the SetStoryOrderFieldValue overloads above also
		''' accept Double, Decimal and Long.
		''' </summary>
		Public Property StoryOrder() As Int32
			Get
				Return MyBase.GetValue(TableUtils.StoryOrderColumn).ToInt32()
			End Get
			Set(ByVal Value As Int32)
				MyBase.SetValue(New ColumnValue(Value), TableUtils.StoryOrderColumn)
			End Set			
		End Property
	
		Public ReadOnly Property StoryOrderSpecified() As Boolean
			Get
				Dim val As ColumnValue = MyBase.GetValue(TableUtils.StoryOrderColumn)
				if val Is Nothing OrElse val.IsNull Then Return False
				Return True
			End Get
		End Property
	
		Public ReadOnly Property StoryOrderDefault() As String
			Get
				Return TableUtils.StoryOrderColumn.DefaultValue
			End Get
		End Property 	

#End Region	

#Region " DateStamp "

		Public Function GetDateStampValue() As ColumnValue 
			Return MyBase.GetValue(TableUtils.DateStampColumn)
		End Function
			
		''' <summary>
		''' Calls ToDateTime on the stored value, so check DateStampSpecified first when the row may
		''' have no date.
		''' </summary>
		Public Function GetDateStampFieldValue() As DateTime
			Return MyBase.GetValue(TableUtils.DateStampColumn).ToDateTime()
		End Function

		Public Sub SetDateStampFieldValue(ByVal val As ColumnValue)
			MyBase.SetValue(val, TableUtils.DateStampColumn)
		End Sub

		''' <summary>
		''' The String overload hands the text to SetString, while the DateTime overload wraps the
		''' value directly in a ColumnValue.
		''' </summary>
		Public Sub SetDateStampFieldValue(ByVal val As String)
			MyBase.SetString(val, TableUtils.DateStampColumn)
		End Sub

		Public Sub SetDateStampFieldValue(ByVal val As DateTime)
			MyBase.SetValue(New ColumnValue(val), TableUtils.DateStampColumn)
		End Sub

		Public Property DateStamp() As DateTime
			Get
				Return MyBase.GetValue(TableUtils.DateStampColumn).ToDateTime()
			End Get
			Set(ByVal Value As DateTime)
				MyBase.SetValue(New ColumnValue(Value), TableUtils.DateStampColumn)
			End Set			
		End Property
	
		Public ReadOnly Property DateStampSpecified() As Boolean
			Get
				Dim val As ColumnValue = MyBase.GetValue(TableUtils.DateStampColumn)
				if val Is Nothing OrElse val.IsNull Then Return False
				Return True
			End Get
		End Property
	
		Public ReadOnly Property DateStampDefault() As String
			Get
				Return TableUtils.DateStampColumn.DefaultValue
			End Get
		End Property 	

#End Region	

#Region " ContentImage "

		Public Function GetContentImageValue() As ColumnValue 
			Return MyBase.GetValue(TableUtils.ContentImageColumn)
		End Function
			
		''' <summary>
		''' Returns the binary column through ToBinary, and ContentImageSpecified tells whether an
		''' image is stored at all.
		''' </summary>
		Public Function GetContentImageFieldValue() As Byte()
			Return MyBase.GetValue(TableUtils.ContentImageColumn).ToBinary()
		End Function

		Public Sub SetContentImageFieldValue(ByVal val As ColumnValue)
			MyBase.SetValue(val, TableUtils.ContentImageColumn)
		End Sub

		''' <summary>
		''' A String is accepted for the binary column too, and it is passed to the base SetString
		''' with the image column.
		''' </summary>
		Public Sub SetContentImageFieldValue(ByVal val As String)
			MyBase.SetString(val, TableUtils.ContentImageColumn)
		End Sub

		Public Sub SetContentImageFieldValue(ByVal val As Byte())
			MyBase.SetValue(New ColumnValue(val), TableUtils.ContentImageColumn)
		End Sub

		Public Property ContentImage() As Byte()
			Get
				Return MyBase.GetValue(TableUtils.ContentImageColumn).ToBinary()
			End Get
			Set(ByVal Value As Byte())
				MyBase.SetValue(New ColumnValue(Value), TableUtils.ContentImageColumn)
			End Set			
		End Property
	
		Public ReadOnly Property ContentImageSpecified() As Boolean
			Get
				Dim val As ColumnValue = MyBase.GetValue(TableUtils.ContentImageColumn)
				if val Is Nothing OrElse val.IsNull Then Return False
				Return True
			End Get
		End Property
	
		''' <summary>
		''' The default comes back as a string even though the column holds bytes.
		''' </summary>
		Public ReadOnly Property ContentImageDefault() As String
			Get
				Return TableUtils.ContentImageColumn.DefaultValue
			End Get
		End Property 	

#End Region	

End Class

#End Region

End Namespace
