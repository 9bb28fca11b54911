Namespace Business

#Region "BaseUserRolesRecord Class"

    ''' <summary>
    ''' One user-role assignment row. Implementing IUserRoleRecord lets the base framework read a
    ''' user id and a role name from it without knowing this class.
    ''' </summary>
    <Serializable()> _
    Public Class BaseUserRolesRecord
        Inherits BaseClasses.Data.PrimaryKeyRecord
        Implements BaseClasses.IUserRoleRecord

        ''' <summary>
        ''' Every instance shares the single UserRolesTable.Instance, and both constructors bind to
        ''' it, so column objects compare equal across records.
        ''' </summary>
        Public Shared ReadOnly TableUtils As UserRolesTable = UserRolesTable.Instance

        Protected Sub New()
            MyBase.New(TableUtils)
        End Sub

        ''' <summary>
        ''' Wraps an existing record and keeps its values while attaching it to this table's
        ''' definition.
        ''' </summary>
        Protected Sub New(ByVal record As BaseClasses.Data.PrimaryKeyRecord)
            MyBase.New(record, TableUtils)
        End Sub


#Region "Convenience methods to get/set values of fields"

    ' convenience method
        Public Function GetUserId() As String Implements BaseClasses.IUserRoleRecord.GetUserId

            ' Reads the column that the table exposes as IUserTable.UserIdColumn, not
            ' UserId0Column by name. DirectCast throws InvalidCastException if TableAccess does
            ' not implement that interface.
            Return CType(Me, BaseClasses.IRecord).GetString(DirectCast(TableAccess, BaseClasses.IUserTable).UserIdColumn)
        End Function

    ' convenience method
        Public Function GetUserRole() As String Implements BaseClasses.IUserRoleRecord.GetUserRole

            ' Same pattern as GetUserId. The role column comes from the table's IUserRoleTable
            ' mapping and is returned as a string.
            Return CType(Me, BaseClasses.IRecord).GetString(DirectCast(TableAccess, BaseClasses.IUserRoleTable).UserRoleColumn)
        End Function

    'Convenience method to access the ColumnValue object for the UserRoleID field. 
        Public Function GetUserRoleIDValue() As BaseClasses.Data.ColumnValue
            Return MyBase.GetValue(TableUtils.UserRoleIDColumn)
        End Function

    'Convenience method to get the value of the UserRoleID field
        Public Function GetUserRoleIDFieldValue() As Integer
            ' Check UserRoleIDSpecified first when a null field must be told apart from a real
            ' value.
            Return MyBase.GetValue(TableUtils.UserRoleIDColumn).ToInt32()
        End Function

    'Convenience method to access the ColumnValue object for the UserId0 field. 
        Public Function GetUserId0Value() As BaseClasses.Data.ColumnValue
            Return MyBase.GetValue(TableUtils.UserId0Column)
        End Function

    'Convenience method to get the value of the UserId0 field
        Public Function GetUserId0FieldValue() As Integer
            Return MyBase.GetValue(TableUtils.UserId0Column).ToInt32()
        End Function

    'Convenience method to set the value of the UserId0 field
        Public Sub SetUserId0FieldValue(ByVal val As BaseClasses.Data.ColumnValue)
            MyBase.SetValue(val, TableUtils.UserId0Column)
        End Sub

    'Convenience method to set the value of the UserId0 field
        Public Sub SetUserId0FieldValue(ByVal val As String)
            ' The string overload goes through SetString, so parsing the text into the column's
            ' type is left to the base class.
            MyBase.SetString(val, TableUtils.UserId0Column)
        End Sub

    'Convenience method to set the value of the UserId0 field
        Public Sub SetUserId0FieldValue(ByVal val As Double)
            ' Double, Decimal and Long overloads wrap the value in a ColumnValue, as the Integer
            ' property setter does; range checks against the int column are left to the base
            ' class.
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(val), TableUtils.UserId0Column)
        End Sub

    'Convenience method to set the value of the UserId0 field
        Public Sub SetUserId0FieldValue(ByVal val As Decimal)
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(val), TableUtils.UserId0Column)
        End Sub

    'Convenience method to set the value of the UserId0 field
        Public Sub SetUserId0FieldValue(ByVal val As Long)
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(val), TableUtils.UserId0Column)
        End Sub

    'Convenience method to access the ColumnValue object for the RoleID field. 
        Public Function GetRoleIDValue() As BaseClasses.Data.ColumnValue
            Return MyBase.GetValue(TableUtils.RoleIDColumn)
        End Function

    'Convenience method to get the value of the RoleID field
        Public Function GetRoleIDFieldValue() As Integer
            Return MyBase.GetValue(TableUtils.RoleIDColumn).ToInt32()
        End Function

    'Convenience method to set the value of the RoleID field
        Public Sub SetRoleIDFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
            MyBase.SetValue(val, TableUtils.RoleIDColumn)
        End Sub

    'Convenience method to set the value of the RoleID field
        Public Sub SetRoleIDFieldValue(ByVal val As String)
            ' Same string path as SetUserId0FieldValue(String).
            MyBase.SetString(val, TableUtils.RoleIDColumn)
        End Sub

    'Convenience method to set the value of the RoleID field
        Public Sub SetRoleIDFieldValue(ByVal val As Double)
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(val), TableUtils.RoleIDColumn)
        End Sub

    'Convenience method to set the value of the RoleID field
        Public Sub SetRoleIDFieldValue(ByVal val As Decimal)
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(val), TableUtils.RoleIDColumn)
        End Sub

    'Convenience method to set the value of the RoleID field
        Public Sub SetRoleIDFieldValue(ByVal val As Long)
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(val), TableUtils.RoleIDColumn)
        End Sub

    'Convenience method to access the ColumnValue object for the ProjectID field. 
        Public Function GetProjectIDValue() As BaseClasses.Data.ColumnValue
            Return MyBase.GetValue(TableUtils.ProjectIDColumn)
        End Function

    'Convenience method to get the value of the ProjectID field
        Public Function GetProjectIDFieldValue() As Integer
            Return MyBase.GetValue(TableUtils.ProjectIDColumn).ToInt32()
        End Function

    'Convenience method to set the value of the ProjectID field
        Public Sub SetProjectIDFieldValue(ByVal val As BaseClasses.Data.ColumnValue)
            MyBase.SetValue(val, TableUtils.ProjectIDColumn)
        End Sub

    'Convenience method to set the value of the ProjectID field
        Public Sub SetProjectIDFieldValue(ByVal val As String)
            MyBase.SetString(val, TableUtils.ProjectIDColumn)
        End Sub

    'Convenience method to set the value of the ProjectID field
        Public Sub SetProjectIDFieldValue(ByVal val As Double)
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(val), TableUtils.ProjectIDColumn)
        End Sub

    'Convenience method to set the value of the ProjectID field
        Public Sub SetProjectIDFieldValue(ByVal val As Decimal)
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(val), TableUtils.ProjectIDColumn)
        End Sub

    'Convenience method to set the value of the ProjectID field
        Public Sub SetProjectIDFieldValue(ByVal val As Long)
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(val), TableUtils.ProjectIDColumn)
        End Sub

#End Region


#Region "Convenience methods to access the Value object of the column and related values"

    ' <summary>
    ' Convenience method to get the value of the UserRoleID field
    ' </summary>
    Public Property UserRoleID() As Integer
        Get
            Return MyBase.GetValue(TableUtils.UserRoleIDColumn).ToInt32()
        End Get
        Set(ByVal Value As Integer)
        
            ' Wrapping the Integer in a new ColumnValue replaces any previous value, including a
            ' null.
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(Value), TableUtils.UserRoleIDColumn)
            
        End Set
    End Property


    ' <summary>
    ' Convenience method to test if the value of the UserRoleID field configured to be read-only is NULL.
    ' </summary>
    Public ReadOnly Property UserRoleIDSpecified() As Boolean
        Get
            Dim Value as BaseClasses.Data.ColumnValue = MyBase.GetValue(TableUtils.UserRoleIDColumn)
            ' False both when no ColumnValue is held and when the held value is null; only a
            ' non-null value counts as specified.
            if Value Is Nothing OrElse Value.IsNull Then Return False Else Return True
        End Get
    End Property


    ' <summary>
    ' Convenience method to get the Default value of the UserRoleID field
    ' </summary>
    Public ReadOnly Property UserRoleIDDefault() As String
        Get
            ' Returned as the column's configured default string, not converted to Integer.
            Return TableUtils.UserRoleIDColumn.DefaultValue
        End Get
    End Property


    ' <summary>
    ' Convenience method to get the value of the UserId0 field
    ' </summary>
    Public Property UserId0() As Integer
        Get
            Return MyBase.GetValue(TableUtils.UserId0Column).ToInt32()
        End Get
        Set(ByVal Value As Integer)
        
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(Value), TableUtils.UserId0Column)
            
        End Set
    End Property


    ' <summary>
    ' Convenience method to test if the value of the UserId0 field configured to be read-only is NULL.
    ' </summary>
    Public ReadOnly Property UserId0Specified() As Boolean
        Get
            Dim Value as BaseClasses.Data.ColumnValue = MyBase.GetValue(TableUtils.UserId0Column)
            if Value Is Nothing OrElse Value.IsNull Then Return False Else Return True
        End Get
    End Property


    ' <summary>
    ' Convenience method to get the Default value of the UserId0 field
    ' </summary>
    Public ReadOnly Property UserId0Default() As String
        Get
            Return TableUtils.UserId0Column.DefaultValue
        End Get
    End Property


    ' <summary>
    ' Convenience method to get the value of the RoleID field
    ' </summary>
    Public Property RoleID() As Integer
        Get
            Return MyBase.GetValue(TableUtils.RoleIDColumn).ToInt32()
        End Get
        Set(ByVal Value As Integer)
        
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(Value), TableUtils.RoleIDColumn)
            
        End Set
    End Property


    ' <summary>
    ' Convenience method to test if the value of the RoleID field configured to be read-only is NULL.
    ' </summary>
    Public ReadOnly Property RoleIDSpecified() As Boolean
        Get
            Dim Value as BaseClasses.Data.ColumnValue = MyBase.GetValue(TableUtils.RoleIDColumn)
            if Value Is Nothing OrElse Value.IsNull Then Return False Else Return True
        End Get
    End Property


    ' <summary>
    ' Convenience method to get the Default value of the RoleID field
    ' </summary>
    Public ReadOnly Property RoleIDDefault() As String
        Get
            Return TableUtils.RoleIDColumn.DefaultValue
        End Get
    End Property


    ' <summary>
    ' Convenience method to get the value of the ProjectID field
    ' </summary>
    Public Property ProjectID() As Integer
        Get
            Return MyBase.GetValue(TableUtils.ProjectIDColumn).ToInt32()
        End Get
        Set(ByVal Value As Integer)
        
            MyBase.SetValue(New BaseClasses.Data.ColumnValue(Value), TableUtils.ProjectIDColumn)
            
        End Set
    End Property


    ' <summary>
    ' Convenience method to test if the value of the ProjectID field configured to be read-only is NULL.
    ' </summary>
    Public ReadOnly Property ProjectIDSpecified() As Boolean
        Get
            Dim Value as BaseClasses.Data.ColumnValue = MyBase.GetValue(TableUtils.ProjectIDColumn)
            if Value Is Nothing OrElse Value.IsNull Then Return False Else Return True
        End Get
    End Property


    ' <summary>
    ' Convenience method to get the Default value of the ProjectID field
    ' </summary>
    Public ReadOnly Property ProjectIDDefault() As String
        Get
            Return TableUtils.ProjectIDColumn.DefaultValue
        End Get
    End Property
#End Region

    End Class

#End Region

End Namespace
