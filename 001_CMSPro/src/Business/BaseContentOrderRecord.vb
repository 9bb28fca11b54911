Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses
Imports System

Namespace Business
	''' <summary>
	''' The generated superclass for the <see cref="ContentOrderRecord"></see> class.
	''' </summary>
	''' <remarks>
	''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
	''' use the methods of the <see cref="ContentOrderTable"></see> class.
	''' </remarks>
	''' <seealso cref="ContentOrderTable"></seealso>
	''' <seealso cref="ContentOrderRecord"></seealso>

	<Serializable()> _
	Public Class BaseContentOrderRecord
		Inherits BaseClasses.Data.PrimaryKeyRecord

		''' <summary>
		''' Shared by every instance, so all records of this type read their column metadata from
		''' the one ContentOrderTable instance.
		''' </summary>
		Public Shared Shadows ReadOnly TableUtils As ContentOrderTable = ContentOrderTable.Instance
		
		''' <summary>
		''' Protected, so records are obtained through ContentOrderTable rather than created
		''' directly.
		''' </summary>
		Protected Sub New()
			MyBase.New(TableUtils)
		End Sub
	
		''' <summary>
		''' Wraps an existing record with this table's column metadata, so the accessors below can
		''' address its columns.
		''' </summary>
		Protected Sub New(ByVal record As BaseClasses.Data.PrimaryKeyRecord)
			MyBase.New(record, TableUtils)
		
		End Sub
	
	
		' -------------------------------------------------------------------------------
		' OrderByID
		' -------------------------------------------------------------------------------
		''' <summary>
		''' Returns the value of the underlying database column ContentOrders.OrderByID.
		''' </summary>
		Public Function GetOrderByIDValue() As BaseClasses.Data.ColumnValue
		
			Return GetValue(TableUtils.OrderByIDColumn)
			
		End Function
	
		''' <summary>
		''' Returns the value of the underlying database column ContentOrders.OrderByID.
		''' </summary>

		Public Function GetOrderByIDFieldValue() As Integer
		
			' Typed counterpart of GetOrderByIDValue, converting the column value with ToInt32.
			Return GetValue(TableUtils.OrderByIDColumn).ToInt32()
			
		End Function
		
		''' <summary>
		''' Sets the value of the underlying database column ContentOrders.OrderByID.
		''' </summary>
		Public Sub SetOrderByIDFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
		
			SetValue(val, TableUtils.OrderByIDColumn)
			
		End Sub
		
		''' <summary>
		''' Sets the value of the underlying database column ContentOrders.OrderByID.
		''' </summary>
		Public Sub SetOrderByIDFieldValue(ByVal val As String)
			' Unlike the numeric overloads, text goes through SetString, the same path the
			' OrderByID property does not use.
			SetString(val, TableUtils.OrderByIDColumn)
		End Sub
		
		''' <summary>
		''' Sets the value of the underlying database column ContentOrders.OrderByID.
		''' </summary>
		Public Sub SetOrderByIDFieldValue(ByVal val As Double)
			' The value is wrapped as a Double without narrowing to Integer in this class, so any
			' conversion happens further down.
			SetValue(New BaseClasses.Data.ColumnValue( val ) , TableUtils.OrderByIDColumn)
		End Sub
		
		''' <summary>
		''' Sets the value of the underlying database column ContentOrders.OrderByID.
		''' </summary>
		Public Sub SetOrderByIDFieldValue(ByVal val As Decimal)
			' Passed on as a Decimal; no rounding or range check is made here.
			SetValue(New BaseClasses.Data.ColumnValue( val ) , TableUtils.OrderByIDColumn)
		End Sub
		
		''' <summary>
		''' Sets the value of the underlying database column ContentOrders.OrderByID.
		''' </summary>
		Public Sub SetOrderByIDFieldValue(ByVal val As Long)
			' Passed on as a Long; values outside the Integer range are not rejected in this
			' class.
			SetValue(New BaseClasses.Data.ColumnValue( val ) , TableUtils.OrderByIDColumn)
		End Sub
		
		' -------------------------------------------------------------------------------
		' OrderByText
		' -------------------------------------------------------------------------------
		''' <summary>
		''' Returns the value of the underlying database column ContentOrders.OrderByText.
		''' </summary>
		Public Function GetOrderByTextValue() As BaseClasses.Data.ColumnValue
		
			Return GetValue(TableUtils.OrderByTextColumn)
			
		End Function
	
		''' <summary>
		''' Returns the value of the underlying database column ContentOrders.OrderByText.
		''' </summary>

		Public Function GetOrderByTextFieldValue() As String
		
			Return GetValue(TableUtils.OrderByTextColumn).ToString()
			
		End Function
		
		''' <summary>
		''' Sets the value of the underlying database column ContentOrders.OrderByText.
		''' </summary>
		Public Sub SetOrderByTextFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
		
			SetValue(val, TableUtils.OrderByTextColumn)
			
		End Sub
		
		''' <summary>
		''' Sets the value of the underlying database column ContentOrders.OrderByText.
		''' </summary>
		Public Sub SetOrderByTextFieldValue(ByVal val As String)
			' This overload wraps the string in a ColumnValue, while the OrderByText property
			' setter goes through SetString.
			SetValue(New BaseClasses.Data.ColumnValue( val ) , TableUtils.OrderByTextColumn)
		End Sub
		
		' -------------------------------------------------------------------------------
		' OrderBySQL
		' -------------------------------------------------------------------------------
		''' <summary>
		''' Returns the value of the underlying database column ContentOrders.OrderBySQL.
		''' </summary>
		Public Function GetOrderBySQLValue() As BaseClasses.Data.ColumnValue
		
			Return GetValue(TableUtils.OrderBySQLColumn)
			
		End Function
	
		''' <summary>
		''' Returns the value of the underlying database column ContentOrders.OrderBySQL.
		''' </summary>

		Public Function GetOrderBySQLFieldValue() As String
		
			Return GetValue(TableUtils.OrderBySQLColumn).ToString()
			
		End Function
		
		''' <summary>
		''' Sets the value of the underlying database column ContentOrders.OrderBySQL.
		''' </summary>
		Public Sub SetOrderBySQLFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
		
			SetValue(val, TableUtils.OrderBySQLColumn)
			
		End Sub
		
		''' <summary>
		''' Sets the value of the underlying database column ContentOrders.OrderBySQL.
		''' </summary>
		Public Sub SetOrderBySQLFieldValue(ByVal val As String)
			SetValue(New BaseClasses.Data.ColumnValue( val ) , TableUtils.OrderBySQLColumn)
		End Sub
		
		
		' -------------------------------------------------------------------------------
		' OrderByID
		' -------------------------------------------------------------------------------
		''' <summary>
		''' Gets or sets the value of the underlying database column ContentOrders.OrderByID.
		''' </summary>
		Public Property OrderByID() As Integer
			Get
				' Same read as GetOrderByIDFieldValue, exposed as a property for binding.
				Return GetValue(TableUtils.OrderByIDColumn).ToInt32()
			End Get
			
			Set(ByVal value As Integer)
				SetValue(New BaseClasses.Data.ColumnValue( value ), TableUtils.OrderByIDColumn)
			End Set
		End Property
		
		''' <summary>
		''' Determines whether the underlying database column ContentOrders.OrderByID value is specified.
		''' </summary>
		Public ReadOnly Property OrderByIDSpecified() As Boolean
			Get
		 		Dim val As BaseClasses.Data.ColumnValue = GetValue(TableUtils.OrderByIDColumn)
				' A missing ColumnValue and a database null both count as not specified.
				If val Is Nothing OrElse val.IsNull Then
		 			Return False
				Else
					Return True
				End If
			End Get
		End Property
		
		''' <summary>
		''' Returns the value of the underlying database column ContentOrders.OrderByID.
		''' </summary>
		Public ReadOnly Property OrderByIDDefault() As String
			Get
				' This is the column's declared default as a string, not the record's current
				' value.
				Return TableUtils.OrderByIDColumn.DefaultValue
			End Get
		End Property
		' -------------------------------------------------------------------------------
		' OrderByText
		' -------------------------------------------------------------------------------
		''' <summary>
		''' Gets or sets the value of the underlying database column ContentOrders.OrderByText.
		''' </summary>
		Public Property OrderByText() As String
			Get
				Return GetValue(TableUtils.OrderByTextColumn).ToString()
			End Get
			
			Set(ByVal value As String)
				' Uses SetString, so it matches SetOrderByIDFieldValue(String) rather than
				' SetOrderByTextFieldValue(String).
				SetString(value, TableUtils.OrderByTextColumn)
			End Set
		End Property
		
		''' <summary>
		''' Determines whether the underlying database column ContentOrders.OrderByText value is specified.
		''' </summary>
		Public ReadOnly Property OrderByTextSpecified() As Boolean
			Get
		 		Dim val As BaseClasses.Data.ColumnValue = GetValue(TableUtils.OrderByTextColumn)
				If val Is Nothing OrElse val.IsNull Then
		 			Return False
				Else
					Return True
				End If
			End Get
		End Property
		
		''' <summary>
		''' Returns the value of the underlying database column ContentOrders.OrderByText.
		''' </summary>
		Public ReadOnly Property OrderByTextDefault() As String
			Get
				' Declared default of the column, independent of whatever the record currently
				' holds.
				Return TableUtils.OrderByTextColumn.DefaultValue
			End Get
		End Property
		' -------------------------------------------------------------------------------
		' OrderBySQL
		' -------------------------------------------------------------------------------
		''' <summary>
		''' Gets or sets the value of the underlying database column ContentOrders.OrderBySQL.
		''' </summary>
		Public Property OrderBySQL() As String
			Get
				Return GetValue(TableUtils.OrderBySQLColumn).ToString()
			End Get
			
			Set(ByVal value As String)
				' Goes through SetString, whereas SetOrderBySQLFieldValue(String) wraps the value
				' in a ColumnValue.
				SetString(value, TableUtils.OrderBySQLColumn)
			End Set
		End Property
		
		''' <summary>
		''' Determines whether the underlying database column ContentOrders.OrderBySQL value is specified.
		''' </summary>
		Public ReadOnly Property OrderBySQLSpecified() As Boolean
			Get
		 		Dim val As BaseClasses.Data.ColumnValue = GetValue(TableUtils.OrderBySQLColumn)
				If val Is Nothing OrElse val.IsNull Then
		 			Return False
				Else
					Return True
				End If
			End Get
		End Property
		
		''' <summary>
		''' Returns the value of the underlying database column ContentOrders.OrderBySQL.
		''' </summary>
		Public ReadOnly Property OrderBySQLDefault() As String
			Get
				Return TableUtils.OrderBySQLColumn.DefaultValue
			End Get
		End Property
		
		
	End Class	

End Namespace
