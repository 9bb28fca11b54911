Imports BaseClasses
Imports BaseClasses.Data

Namespace Business


#Region "BaseUsersRecord Class"
	''' <summary>
	''' The generated superclass for the <see cref="UsersRecord"></see> class.
	''' </summary>
	''' <remarks>
	''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
	''' use the methods of the <see cref="UsersTable"></see> class.
	''' </remarks>
	''' <seealso cref="UsersTable"></seealso>
	''' <seealso cref="UsersRecord"></seealso>

	<Serializable()> _
	Public Class BaseUsersRecord
		Inherits PrimaryKeyRecord
		Implements BaseClasses.IUserIdentityRecord

#Region "Convenience methods to get/set values of fields"

		'Convenience method for retrieving the record instance identifier
		Public Function GetUserId() As String Implements BaseClasses.IUserIdentityRecord.GetUserId
			' Throws InvalidCastException if TableAccess does not implement IUserTable. The
			' identity getters resolve their columns through the table's interfaces, not through
			' the TableUtils columns below.
			Dim val As String = CType(Me, IRecord).GetString(CType(Me.TableAccess, IUserTable).UserIdColumn)
			Return val
		End Function

		'Convenience method for retrieving the user's username
		Public Function GetUserName() As String Implements BaseClasses.IUserIdentityRecord.GetUserName
			' The column is whichever one the table maps as the user name. It is not necessarily
			' UserName0Column.
			Dim val As String = CType(Me, IRecord).GetString(CType(Me.TableAccess, IUserIdentityTable).UserNameColumn)
			Return val
		End Function

		'Convenience method for retrieving the user's password
		Public Function GetUserPassword() As String Implements BaseClasses.IUserIdentityRecord.GetUserPassword
			' Returns the stored column value unchanged, so callers compare against exactly what
			' the table holds.
			Dim val As String = CType(Me, IRecord).GetString(CType(Me.TableAccess, IUserIdentityTable).UserPasswordColumn)
			Return val
		End Function

		'Convenience method for retrieving the user's email
		Public Function GetUserEmail() As String Implements BaseClasses.IUserIdentityRecord.GetUserEmail
			Dim val As String = CType(Me, IRecord).GetString(CType(Me.TableAccess, IUserIdentityTable).UserEmailColumn)
			Return val
		End Function

		'Convenience method for retrieving the user's roles (UserRoles table)
		Public Function GetUserRoles() As String() Implements BaseClasses.IUserIdentityRecord.GetUserRoles
			' A record that is its own role record has exactly one role, so no lookup is made and
			' a one-element array is returned.
			If TypeOf Me Is BaseClasses.IUserRoleRecord Then
				' This record is also implementing UserRoleRecord.
				Dim list() As String = {CType(Me, IUserRoleRecord).GetUserRole()}
				Return list
			Else
				' Throws InvalidCastException if TableAccess does not implement
				' IUserIdentityTable.
				Dim userRoleTable As BaseClasses.IUserRoleTable = CType(Me.TableAccess, IUserIdentityTable).GetUserRoleTable()
				' With no role table the result is Nothing, not an empty array. Callers must test
				' for Nothing before iterating.
				If IsNothing(userRoleTable) Then
					Return Nothing
				Else
					' Selects only role rows whose user id column matches this record's GetUserId
					' value.
					Dim filter As BaseClasses.Data.ColumnValueFilter = BaseClasses.Data.BaseFilter.CreateUserIdFilter(CType(userRoleTable, IUserTable), Me.GetUserId())
					' Fetches a single page of at most MAX_BATCH_SIZE rows, so roles beyond that
					' batch are not returned. Every row must implement IUserRoleRecord or the loop
					' below fails its cast.
					Dim recs As System.Collections.ArrayList = userRoleTable.GetRecordList(filter, New OrderBy(False, False), BaseClasses.Data.BaseTable.MIN_PAGE_NUMBER, BaseClasses.Data.BaseTable.MAX_BATCH_SIZE)
					' Capacity is preset to the row count, so adding the roles never grows the
					' list.
					Dim list As New ArrayList(recs.Count())
					For Each rec As IUserRoleRecord In recs
						list.Add(rec.GetUserRole())
					Next
					' Yields a String() rather than Object(). No matching rows give a zero-length
					' array. Duplicate roles are kept as stored.
					Return CType(list.ToArray(GetType(String)), String())
				End If
			End If
		End Function


		'to get UserId0
		Public Function GetUserId0Value() As BaseClasses.Data.ColumnValue
			Return Me.GetValue(TableUtils.UserId0Column)
		End Function

		''' <summary>
		''' Unlike GetUserId, which returns a String, this reads UserId0 as an Int32.
		''' </summary>
		Public Function GetUserId0FieldValue() As Int32
			Return Me.GetValue(TableUtils.UserId0Column).ToInt32()
		End Function


		'to get and set UserName0
		Public Function GetUserName0Value() As BaseClasses.Data.ColumnValue
			Return Me.GetValue(TableUtils.UserName0Column)
		End Function

		''' <summary>
		''' Converts the stored value with ColumnValue.ToString, the same way as the UserName0
		''' property getter.
		''' </summary>
		Public Function GetUserName0FieldValue() As [String]
			Return Me.GetValue(TableUtils.UserName0Column).ToString()
		End Function

		' SetUserName0FieldValue overload that takes a ColumnVal
		Public Sub SetUserName0FieldValue(ByVal val As BaseClasses.Data.ColumnValue)
			Me.SetValue(val, TableUtils.UserName0Column)
		End Sub

		''' <summary>
		''' Wraps the string in a ColumnValue before storing. The UserName0 property setter stores
		''' through SetString instead.
		''' </summary>
		Public Sub SetUserName0FieldValue(ByVal val As [String])
			Dim valColVal As New BaseClasses.Data.ColumnValue(val)
			Me.SetValue(valColVal, TableUtils.UserName0Column)
		End Sub

		'to get and set email
		Public Function GetemailValue() As BaseClasses.Data.ColumnValue
			Return Me.GetValue(TableUtils.emailColumn)
		End Function

		Public Function GetemailFieldValue() As [String]
			Return Me.GetValue(TableUtils.emailColumn).ToString()
		End Function

		' SetemailFieldValue overload that takes a ColumnVal
		Public Sub SetemailFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
			Me.SetValue(val, TableUtils.emailColumn)
		End Sub

		''' <summary>
		''' Wraps the string in a ColumnValue. The email property setter uses SetString instead.
		''' </summary>
		Public Sub SetemailFieldValue(ByVal val As [String])
			Dim valColVal As New BaseClasses.Data.ColumnValue(val)
			Me.SetValue(valColVal, TableUtils.emailColumn)
		End Sub

		'to get and set FirstName
		Public Function GetFirstNameValue() As BaseClasses.Data.ColumnValue
			Return Me.GetValue(TableUtils.FirstNameColumn)
		End Function

		Public Function GetFirstNameFieldValue() As [String]
			Return Me.GetValue(TableUtils.FirstNameColumn).ToString()
		End Function

		' SetFirstNameFieldValue overload that takes a ColumnVal
		Public Sub SetFirstNameFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
			Me.SetValue(val, TableUtils.FirstNameColumn)
		End Sub

		''' <summary>
		''' Wraps the string in a ColumnValue. The FirstName property setter uses SetString instead.
		''' </summary>
		Public Sub SetFirstNameFieldValue(ByVal val As [String])
			Dim valColVal As New BaseClasses.Data.ColumnValue(val)
			Me.SetValue(valColVal, TableUtils.FirstNameColumn)
		End Sub

		'to get and set LastName
		Public Function GetLastNameValue() As BaseClasses.Data.ColumnValue
			Return Me.GetValue(TableUtils.LastNameColumn)
		End Function

		Public Function GetLastNameFieldValue() As [String]
			Return Me.GetValue(TableUtils.LastNameColumn).ToString()
		End Function

		' SetLastNameFieldValue overload that takes a ColumnVal
		Public Sub SetLastNameFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
			Me.SetValue(val, TableUtils.LastNameColumn)
		End Sub

		''' <summary>
		''' Wraps the string in a ColumnValue. The LastName property setter uses SetString instead.
		''' </summary>
		Public Sub SetLastNameFieldValue(ByVal val As [String])
			Dim valColVal As New BaseClasses.Data.ColumnValue(val)
			Me.SetValue(valColVal, TableUtils.LastNameColumn)
		End Sub

		'to get and set password
		Public Function GetpasswordValue() As BaseClasses.Data.ColumnValue
			Return Me.GetValue(TableUtils.passwordColumn)
		End Function

		Public Function GetpasswordFieldValue() As [String]
			Return Me.GetValue(TableUtils.passwordColumn).ToString()
		End Function

		' SetpasswordFieldValue overload that takes a ColumnVal
		Public Sub SetpasswordFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
			Me.SetValue(val, TableUtils.passwordColumn)
		End Sub

		''' <summary>
		''' Stores the string as given in the password column.
		''' </summary>
		Public Sub SetpasswordFieldValue(ByVal val As [String])
			Dim valColVal As New BaseClasses.Data.ColumnValue(val)
			Me.SetValue(valColVal, TableUtils.passwordColumn)
		End Sub

		'to get and set fullname
		Public Function GetfullnameValue() As BaseClasses.Data.ColumnValue
			Return Me.GetValue(TableUtils.fullnameColumn)
		End Function

		Public Function GetfullnameFieldValue() As [String]
			Return Me.GetValue(TableUtils.fullnameColumn).ToString()
		End Function

		' SetfullnameFieldValue overload that takes a ColumnVal
		Public Sub SetfullnameFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
			Me.SetValue(val, TableUtils.fullnameColumn)
		End Sub

		''' <summary>
		''' Fullname is stored independently, so setting FirstName or LastName leaves it unchanged.
		''' </summary>
		Public Sub SetfullnameFieldValue(ByVal val As [String])
			Dim valColVal As New BaseClasses.Data.ColumnValue(val)
			Me.SetValue(valColVal, TableUtils.fullnameColumn)
		End Sub
#End Region


#Region "Convenience properties for field values"

		''' <summary>
		''' This is a convenience property that provides direct access to the value of the record's UserId0 field.
		''' </summary>
		Public Property UserId0() As Int32
			Get
				Return Me.GetValue(TableUtils.UserId0Column).ToInt32()
			End Get
			Set(ByVal Value As Int32)
				' The Int32 is wrapped in a ColumnValue, whereas the string properties use
				' SetString.
				Dim val As New BaseClasses.Data.ColumnValue(Value)
				Me.SetValue(val, TableUtils.UserId0Column)
			End Set
		End Property

		''' <summary>
		''' This is a convenience property that tells whether the record's UserId0 field has a value.
		''' </summary>
		Public ReadOnly Property UserId0Specified() As Boolean
			Get
				Dim val As BaseClasses.Data.ColumnValue = Me.GetValue(TableUtils.UserId0Column)
				' False both when no value object exists and when the value is a database null.
				If val Is Nothing OrElse val.IsNull Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides the default value of the record's UserId0 field.
		''' </summary>
		Public ReadOnly Property UserId0Default() As String
			Get
				' Returned as a String even though UserId0 is read as an Int32.
				Return TableUtils.UserId0Column.DefaultValue
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides direct access to the value of the record's UserName0 field.
		''' </summary>
		Public Property UserName0() As String
			Get
				Return Me.GetValue(TableUtils.UserName0Column).ToString()
			End Get
			Set(ByVal Value As String)
				Me.SetString(Value, TableUtils.UserName0Column)
			End Set
		End Property

		''' <summary>
		''' This is a convenience property that tells whether the record's UserName0 field has a value.
		''' </summary>
		Public ReadOnly Property UserName0Specified() As Boolean
			Get
				Dim val As BaseClasses.Data.ColumnValue = Me.GetValue(TableUtils.UserName0Column)
				' False both when no value object exists and when the value is a database null.
				If val Is Nothing OrElse val.IsNull Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides the default value of the record's UserName0 field.
		''' </summary>
		Public ReadOnly Property UserName0Default() As String
			Get
				Return TableUtils.UserName0Column.DefaultValue
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides direct access to the value of the record's email field.
		''' </summary>
		Public Property email() As String
			Get
				Return Me.GetValue(TableUtils.emailColumn).ToString()
			End Get
			Set(ByVal Value As String)
				Me.SetString(Value, TableUtils.emailColumn)
			End Set
		End Property

		''' <summary>
		''' This is a convenience property that tells whether the record's email field has a value.
		''' </summary>
		Public ReadOnly Property emailSpecified() As Boolean
			Get
				Dim val As BaseClasses.Data.ColumnValue = Me.GetValue(TableUtils.emailColumn)
				' False both when no value object exists and when the value is a database null.
				If val Is Nothing OrElse val.IsNull Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides the default value of the record's email field.
		''' </summary>
		Public ReadOnly Property emailDefault() As String
			Get
				Return TableUtils.emailColumn.DefaultValue
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides direct access to the value of the record's FirstName field.
		''' </summary>
		Public Property FirstName() As String
			Get
				Return Me.GetValue(TableUtils.FirstNameColumn).ToString()
			End Get
			Set(ByVal Value As String)
				Me.SetString(Value, TableUtils.FirstNameColumn)
			End Set
		End Property

		''' <summary>
		''' This is a convenience property that tells whether the record's FirstName field has a value.
		''' </summary>
		Public ReadOnly Property FirstNameSpecified() As Boolean
			Get
				Dim val As BaseClasses.Data.ColumnValue = Me.GetValue(TableUtils.FirstNameColumn)
				' False both when no value object exists and when the value is a database null.
				If val Is Nothing OrElse val.IsNull Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides the default value of the record's FirstName field.
		''' </summary>
		Public ReadOnly Property FirstNameDefault() As String
			Get
				Return TableUtils.FirstNameColumn.DefaultValue
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides direct access to the value of the record's LastName field.
		''' </summary>
		Public Property LastName() As String
			Get
				Return Me.GetValue(TableUtils.LastNameColumn).ToString()
			End Get
			Set(ByVal Value As String)
				Me.SetString(Value, TableUtils.LastNameColumn)
			End Set
		End Property

		''' <summary>
		''' This is a convenience property that tells whether the record's LastName field has a value.
		''' </summary>
		Public ReadOnly Property LastNameSpecified() As Boolean
			Get
				Dim val As BaseClasses.Data.ColumnValue = Me.GetValue(TableUtils.LastNameColumn)
				' False both when no value object exists and when the value is a database null.
				If val Is Nothing OrElse val.IsNull Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides the default value of the record's LastName field.
		''' </summary>
		Public ReadOnly Property LastNameDefault() As String
			Get
				Return TableUtils.LastNameColumn.DefaultValue
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides direct access to the value of the record's password field.
		''' </summary>
		Public Property password() As String
			Get
				Return Me.GetValue(TableUtils.passwordColumn).ToString()
			End Get
			Set(ByVal Value As String)
				Me.SetString(Value, TableUtils.passwordColumn)
			End Set
		End Property

		''' <summary>
		''' This is a convenience property that tells whether the record's password field has a value.
		''' </summary>
		Public ReadOnly Property passwordSpecified() As Boolean
			Get
				Dim val As BaseClasses.Data.ColumnValue = Me.GetValue(TableUtils.passwordColumn)
				' False both when no value object exists and when the value is a database null.
				If val Is Nothing OrElse val.IsNull Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides the default value of the record's password field.
		''' </summary>
		Public ReadOnly Property passwordDefault() As String
			Get
				Return TableUtils.passwordColumn.DefaultValue
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides direct access to the value of the record's fullname field.
		''' </summary>
		Public Property fullname() As String
			Get
				Return Me.GetValue(TableUtils.fullnameColumn).ToString()
			End Get
			Set(ByVal Value As String)
				Me.SetString(Value, TableUtils.fullnameColumn)
			End Set
		End Property

		''' <summary>
		''' This is a convenience property that tells whether the record's fullname field has a value.
		''' </summary>
		Public ReadOnly Property fullnameSpecified() As Boolean
			Get
				Dim val As BaseClasses.Data.ColumnValue = Me.GetValue(TableUtils.fullnameColumn)
				' False both when no value object exists and when the value is a database null.
				If val Is Nothing OrElse val.IsNull Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' This is a convenience property that provides the default value of the record's fullname field.
		''' </summary>
		Public ReadOnly Property fullnameDefault() As String
			Get
				Return TableUtils.fullnameColumn.DefaultValue
			End Get
		End Property

#End Region

#Region "Class Constructors"

		''' <summary>
		''' Protected, so instances come from UsersTable or a subclass. Every record binds to the
		''' shared TableUtils.
		''' </summary>
		Protected Sub New()
			MyBase.New(TableUtils)
		End Sub

		''' <summary>
		''' Builds from an existing record but still binds to the shared TableUtils.
		''' </summary>
		Protected Sub New(ByVal record As PrimaryKeyRecord)
			MyBase.New(record, TableUtils)
		End Sub


#End Region

		''' <summary>
		''' One shared UsersTable instance serves all records. As a Shared field it is not part of
		''' the serialized record state.
		''' </summary>
		Public Shared ReadOnly TableUtils As UsersTable = UsersTable.Instance

	End Class

#End Region


End Namespace
