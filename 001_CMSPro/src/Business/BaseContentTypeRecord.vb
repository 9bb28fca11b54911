' Wraps one row of the content-type table as a PrimaryKeyRecord and exposes typed getters and
' setters for its two columns. Every accessor goes through the base GetValue, SetValue or
' SetString calls, using a column object taken from the shared ContentTypeTable singleton, so all
' records share one table description. The Specified properties report whether a column holds a
' non-null value. The Default properties read the default declared on the column.
#Region "Imports"

Imports System
Imports System.Runtime.CompilerServices
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports CMSPro.Business

#End Region

Namespace Business
	

<System.Serializable()> Public Class BaseContentTypeRecord
	Inherits PrimaryKeyRecord
	
	''' <summary>
	''' Each constructor passes this shared singleton to the base, which binds the record to this
	''' table's column definitions.
	''' </summary>
	Public Shared ReadOnly TableUtils As ContentTypeTable = ContentTypeTable.Instance
	
    Protected Sub New() 
		MyBase.New(TableUtils)
	End Sub	
    
	''' <summary>
	''' Builds the record from an existing PrimaryKeyRecord together with this table's columns.
	''' </summary>
	Protected Sub New(ByVal record As PrimaryKeyRecord) 
		MyBase.New(record, TableUtils)
	End Sub	

#Region "Convenience methods to get/set values of fields"

    Public Function GetContentTypeIDValue() As ColumnValue
		Return GetValue(TableUtils.ContentTypeIDColumn)
	End Function
		
    ''' <summary>
    ''' Converts the stored value with ToInt32 and does not check for null first, so callers can
    ''' test ContentTypeIDSpecified before calling this.
    ''' </summary>
    Public Function GetContentTypeIDFieldValue() As Integer
		Return CType(GetValue(TableUtils.ContentTypeIDColumn).ToInt32(), Integer)
	End Function
	
	Public Sub SetContentTypeIDFieldValue(ByVal val As ColumnValue)
		SetValue(val, TableUtils.ContentTypeIDColumn)
	End Sub
	
    ''' <summary>
    ''' String input goes to SetString, unlike the numeric overloads, so the base record handles the
    ''' text conversion.
    ''' </summary>
    Public Sub SetContentTypeIDFieldValue(ByVal val As String)
		SetString(val, TableUtils.ContentTypeIDColumn)
	End Sub
	
	''' <summary>
	''' The Double, Decimal and Long overloads each wrap the number in a ColumnValue before storing
	''' it in the ID column.
	''' </summary>
	Public Sub SetContentTypeIDFieldValue(ByVal val As Double)
        Dim t As ColumnValue = New ColumnValue(val)
		SetValue(t, TableUtils.ContentTypeIDColumn)
	End Sub
	
	Public Sub SetContentTypeIDFieldValue(ByVal val As Decimal)
        Dim t As ColumnValue = New ColumnValue(val)
		SetValue(t, TableUtils.ContentTypeIDColumn)
	End Sub
	
	Public Sub SetContentTypeIDFieldValue(ByVal val As Long)
        Dim t As ColumnValue = New ColumnValue(val)
		SetValue(t, TableUtils.ContentTypeIDColumn)
	End Sub
	

    Public Function GetContentType0Value() As ColumnValue
		Return GetValue(TableUtils.ContentType0Column)
	End Function
		
    Public Function GetContentType0FieldValue() As String
		Return CType(GetValue(TableUtils.ContentType0Column).ToString(), String)
	End Function
	
	Public Sub SetContentType0FieldValue(ByVal val As ColumnValue)
		SetValue(val, TableUtils.ContentType0Column)
	End Sub
	
    Public Sub SetContentType0FieldValue(ByVal val As String)
        Dim t As ColumnValue = New ColumnValue(val)
		SetValue(t, TableUtils.ContentType0Column)
	End Sub
	


#End Region

#Region "Convenience methods to get field names"

    Public Property [ContentTypeID] As Integer
        Get
            Return CType(GetValue(TableUtils.ContentTypeIDColumn).ToInt32(), Integer)
        End Get
        Set(ByVal Value As Integer)
            Dim val As ColumnValue = New ColumnValue(Value)
            SetValue(val, TableUtils.ContentTypeIDColumn)
        End Set
    End Property		
	
	''' <summary>
	''' Returns False only when the base returns Nothing or a ColumnValue flagged IsNull, so a
	''' stored zero still counts as specified.
	''' </summary>
	Public ReadOnly Property ContentTypeIDSpecified() As Boolean
		Get
			Dim val As ColumnValue = GetValue(TableUtils.ContentTypeIDColumn)
			If val Is Nothing OrElse val.IsNull Then
				Return False
			End If
			Return True
		End Get
	End Property
	
	''' <summary>
	''' Returns the column's declared default as text, not as an Integer.
	''' </summary>
	Public ReadOnly Property ContentTypeIDDefault() As String
		Get
			Return TableUtils.ContentTypeIDColumn.DefaultValue
		End Get
	End Property	
    Public Property [ContentType0] As String
        Get
            Return CType(GetValue(TableUtils.ContentType0Column).ToString(), String)
        End Get
        Set(ByVal Value As String)
            ' Uses the same SetString path as the String overload of SetContentType0FieldValue.
            SetString(Value, TableUtils.ContentType0Column)
        End Set
    End Property		
	
	Public ReadOnly Property ContentType0Specified() As Boolean
		Get
			Dim val As ColumnValue = GetValue(TableUtils.ContentType0Column)
			If val Is Nothing OrElse val.IsNull Then
				Return False
			End If
			Return True
		End Get
	End Property
	
	Public ReadOnly Property ContentType0Default() As String
		Get
			Return TableUtils.ContentType0Column.DefaultValue
		End Get
	End Property	

#End Region

End Class

End Namespace
