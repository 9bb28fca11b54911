Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Imports CMSPro.Business

Namespace Business

''' <summary>
''' The generated superclass for the <see cref="ContentUnitRecord"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="ContentUnitTable"></see> class.
''' </remarks>
''' <seealso cref="ContentUnitTable"></seealso>
''' <seealso cref="ContentUnitRecord"></seealso>

<System.SerializableAttribute()> _
Public Class BaseContentUnitRecord
	Inherits PrimaryKeyRecord

	''' <summary>
	''' Shared, so every content unit record uses the same ContentUnitTable instance, and it is not
	''' written out when a record is serialized. It is set before any constructor passes it to the
	''' base class.
	''' </summary>
	Public Shared ReadOnly TableUtils As ContentUnitTable = ContentUnitTable.Instance


#Region "Constructors"

	''' <summary>
	''' Protected, so records come from ContentUnitTable or a subclass, bound to its column set.
	''' </summary>
	Protected Sub New()
		MyBase.New(TableUtils)
	End Sub

	''' <summary>
	''' Passes TableUtils along with the source record, so the copy uses the content unit column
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
	Public Function GetContentUnitIDValue() As ColumnValue
		' The raw value can be Nothing or null. ContentUnitIDSpecified tests both.
		Return Me.GetValue(TableUtils.ContentUnitIDColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Function GetContentUnitIDFieldValue() As Integer
		' This class has no set method for ContentUnitID. Only the ContentUnitID property writes
		' it.
		Return CType(Me.GetValue(TableUtils.ContentUnitIDColumn).ToInt32(), Integer)
	End Function


	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetUnitLabelValue() As ColumnValue
		Return Me.GetValue(TableUtils.UnitLabelColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Function GetUnitLabelFieldValue() As String
		Return CType(Me.GetValue(TableUtils.UnitLabelColumn).ToString(), String)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' This method is used internally by the LoadFromDataSet method
	''' </remarks>
	Public Sub SetUnitLabelFieldValue(ByVal val As ColumnValue)
		' Stores the ColumnValue unchanged, unlike the UnitLabel property setter, which uses
		' SetString.
		Me.SetValue(val, TableUtils.UnitLabelColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <param name="val">The new value.</param>
	''' <remarks>
	''' Use null to set the value to null.  Since this is a non-nullable field, if a null value is passed in, the field value will
	''' be set to an appropriate default value.
	''' </remarks>
	Public Sub SetUnitLabelFieldValue(ByVal val As String)
		' Wraps the string directly, while the UnitLabel setter calls SetString. Keep both paths
		' consistent.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.UnitLabelColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetContentUnitDefinitionIDValue() As ColumnValue
		Return Me.GetValue(TableUtils.ContentUnitDefinitionIDColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Function GetContentUnitDefinitionIDFieldValue() As Integer
		Return CType(Me.GetValue(TableUtils.ContentUnitDefinitionIDColumn).ToInt32(), Integer)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' This method is used internally by the LoadFromDataSet method
	''' </remarks>
	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As ColumnValue)
		' Stores the ColumnValue as given, with no conversion to Integer at this point.
		Me.SetValue(val, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' Use null to set the value to null.  Since this is a non-nullable field, if a null value is passed in, the field value will
	''' be set to an appropriate default value.
	''' </remarks>
	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As String)
		' Text is handed to SetString for conversion. The numeric overloads below wrap the value
		' in a ColumnValue unchanged.
		Me.SetString(val, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As Double)
		' Stored as a Double, but read back through ToInt32. Any fractional part is left to that
		' conversion.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As Decimal)
		' Stored as a Decimal and read back through ToInt32, so the stored and read values can
		' differ.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetContentUnitDefinitionIDFieldValue(ByVal val As Long)
		' Among the numeric overloads, Long is the narrowest widening target for an Integer
		' argument. Values beyond the Integer range can still be stored here, although reads go
		' through ToInt32.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ContentUnitDefinitionIDColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetContentType0Value() As ColumnValue
		Return Me.GetValue(TableUtils.ContentType0Column)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Function GetContentType0FieldValue() As Integer
		' Read through ToInt32, like the ContentType0 property getter.
		Return CType(Me.GetValue(TableUtils.ContentType0Column).ToInt32(), Integer)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' This method is used internally by the LoadFromDataSet method
	''' </remarks>
	Public Sub SetContentType0FieldValue(ByVal val As ColumnValue)
		Me.SetValue(val, TableUtils.ContentType0Column)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' Use null to set the value to null.  Since this is a non-nullable field, if a null value is passed in, the field value will
	''' be set to an appropriate default value.
	''' </remarks>
	Public Sub SetContentType0FieldValue(ByVal val As String)
		' String input goes through SetString. The Double, Decimal and Long overloads wrap the
		' value directly.
		Me.SetString(val, TableUtils.ContentType0Column)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetContentType0FieldValue(ByVal val As Double)
		' The fractional part is kept in the ColumnValue. Reads convert it through ToInt32.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ContentType0Column)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetContentType0FieldValue(ByVal val As Decimal)
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ContentType0Column)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetContentType0FieldValue(ByVal val As Long)
		' Long accepts values outside the Integer range that the getters read through ToInt32.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.ContentType0Column)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	Public Function GetLineOrderValue() As ColumnValue
		Return Me.GetValue(TableUtils.LineOrderColumn)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Function GetLineOrderFieldValue() As Integer
		' Read through ToInt32, the same as the LineOrder property.
		Return CType(Me.GetValue(TableUtils.LineOrderColumn).ToInt32(), Integer)
	End Function

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' This method is used internally by the LoadFromDataSet method
	''' </remarks>
	Public Sub SetLineOrderFieldValue(ByVal val As ColumnValue)
		Me.SetValue(val, TableUtils.LineOrderColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' Use null to set the value to null.  Since this is a non-nullable field, if a null value is passed in, the field value will
	''' be set to an appropriate default value.
	''' </remarks>
	Public Sub SetLineOrderFieldValue(ByVal val As String)
		' String input goes through SetString, unlike the numeric overloads.
		Me.SetString(val, TableUtils.LineOrderColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetLineOrderFieldValue(ByVal val As Double)
		' Fractions are stored as given. The getters read this column as Integer.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.LineOrderColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetLineOrderFieldValue(ByVal val As Decimal)
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.LineOrderColumn)
	End Sub

	''' <summary>
	''' This is a convenience method that provides direct parameterless access to the value of the associated field
	''' </summary>
	Public Sub SetLineOrderFieldValue(ByVal val As Long)
		' Accepts the full Long range, while the getters read this column as Integer.
		Dim colValue As ColumnValue = New ColumnValue(val)
		Me.SetValue(colValue, TableUtils.LineOrderColumn)
	End Sub

#End Region

#Region "Convenience methods to get field names"

	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Property ContentUnitID() As Integer
		Get
			Return Me.GetValue(TableUtils.ContentUnitIDColumn).ToInt32()
		End Get
		Set(ByVal value As Integer)
			' The only path in this class that writes the content unit ID.
			Dim colValue As ColumnValue = New ColumnValue(value)
			Me.SetValue(colValue, TableUtils.ContentUnitIDColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property ContentUnitIDSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.ContentUnitIDColumn)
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
	Public ReadOnly Property ContentUnitIDDefault As String
		Get
			' Returned as a string even though the field is Integer.
			Return TableUtils.ContentUnitIDColumn.DefaultValue
		End Get
	End Property


	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="String"></see>.
	''' </remarks>
	Public Property UnitLabel() As String
		Get
			Return Me.GetValue(TableUtils.UnitLabelColumn).ToString()
		End Get
		Set(ByVal value As String)
			Me.SetString(value, TableUtils.UnitLabelColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property UnitLabelSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.UnitLabelColumn)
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
	Public ReadOnly Property UnitLabelDefault As String
		Get
			Return TableUtils.UnitLabelColumn.DefaultValue
		End Get
	End Property


	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Property ContentUnitDefinitionID() As Integer
		Get
			Return Me.GetValue(TableUtils.ContentUnitDefinitionIDColumn).ToInt32()
		End Get
		Set(ByVal value As Integer)
			' The property takes Integer, while the set methods take ColumnValue, String, Double,
			' Decimal or Long.
			Dim colValue As ColumnValue = New ColumnValue(value)
			Me.SetValue(colValue, TableUtils.ContentUnitDefinitionIDColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property ContentUnitDefinitionIDSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.ContentUnitDefinitionIDColumn)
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
	Public ReadOnly Property ContentUnitDefinitionIDDefault As String
		Get
			Return TableUtils.ContentUnitDefinitionIDColumn.DefaultValue
		End Get
	End Property


	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Property ContentType0() As Integer
		Get
			Return Me.GetValue(TableUtils.ContentType0Column).ToInt32()
		End Get
		Set(ByVal value As Integer)
			' Integer only, so this setter stores no fractional values.
			Dim colValue As ColumnValue = New ColumnValue(value)
			Me.SetValue(colValue, TableUtils.ContentType0Column)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property ContentType0Specified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.ContentType0Column)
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
	Public ReadOnly Property ContentType0Default As String
		Get
			Return TableUtils.ContentType0Column.DefaultValue
		End Get
	End Property


	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated field
	''' </summary>
	''' <remarks>
	''' The native type of the field is <see cref="Integer"></see>.
	''' </remarks>
	Public Property LineOrder() As Integer
		Get
			Return Me.GetValue(TableUtils.LineOrderColumn).ToInt32()
		End Get
		Set(ByVal value As Integer)
			' Integer only. The other LineOrder overloads accept wider types.
			Dim colValue As ColumnValue = New ColumnValue(value)
			Me.SetValue(colValue, TableUtils.LineOrderColumn)
		End Set
	End Property

	''' <summary>
	''' This is a convenience property that can be used to determine if the named field has been set (or initialized).
	''' </summary>
	Public ReadOnly Property LineOrderSpecified() As Boolean
		Get
			Dim val As ColumnValue = Me.GetValue(TableUtils.LineOrderColumn)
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
	Public ReadOnly Property LineOrderDefault As String
		Get
			' Returned as a string even though the field is Integer.
			Return TableUtils.LineOrderColumn.DefaultValue
		End Get
	End Property


#End Region

End Class

End Namespace
