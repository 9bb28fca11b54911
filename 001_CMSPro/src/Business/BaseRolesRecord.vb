#Region "Imports statements"

Imports Microsoft.VisualBasic
Imports System
Imports BaseClasses.Data
Imports System.Data.SqlTypes

#End Region

Namespace Business

    ''' <summary>
    ''' The BaseRolesRecord type implements the CRecord for the BaseRolesTable object, which
    ''' corresponds to the Roles database table.
    '''
    ''' Create an instance of the  CMSPro.Business.RolesRecord class
    ''' (which extends the BaseRolesRecord type) to manipulate a particular record;
    ''' to retrieve a record, use one of the  CMSPro.Business.RolesTable ge
    '''</summary>
    <Serializable()> _
    Public Class BaseRolesRecord
        Inherits PrimaryKeyRecord

        ''' <summary>
        ''' Every roles record is bound to the RolesTable singleton; the constructors below pass it
        ''' to the base record.
        ''' </summary>
        Public Shared ReadOnly TableUtils As RolesTable = RolesTable.Instance

        '''<summary>
        ''' Constructor for BaseRolesRecord,
        ''' it is protected to ensure that the class is abstract and can 
        ''' be only inherited by a derived class.
        '''</summary>
        Protected Sub New()
            ' The base constructor takes a PrimaryKeyTable, hence the cast of the singleton.
            MyBase.New(CType(BaseRolesRecord.TableUtils, PrimaryKeyTable))
        End Sub

        '''<summary>
        ''' This is an internal constructor.
        '''</summary>
        Protected Sub New(ByVal record As PrimaryKeyRecord)
            ' Builds from an existing record but still binds to the same RolesTable singleton.
            MyBase.New(record, CType(BaseRolesRecord.TableUtils, PrimaryKeyTable))
        End Sub

#Region "Special Properties"


        ' general properties

        '''<summary>
        ''' This property provides access to the Values collection indirectly
        ''' via strongly-typed columns
        '''</summary>
        '''
        ' strongly-typed getAccessor
        ' strongly-typed getAccessor
        ' strongly-typed getAccessor
        ' strongly-typed getAccessor
        ' strongly-typed getAccessor
        ' strongly-typed columnn accessor
        ' strongly-typed columnn accessor
        ' strongly-typed columnn accessor
        ' strongly-typed columnn accessor
        ' strongly-typed columnn accessor

        Public Function GetRoleIDValue() As ColumnValue
            GetRoleIDValue = Me.GetValue(TableUtils.RoleIDColumn)
        End Function


        '''<summary>
        ''' Methods to access underlying enumeration
        '''</summary>
        Public Function GetRoleIDFieldValue() As Int32

            GetRoleIDFieldValue = GetValue(TableUtils.RoleIDColumn).ToInt32()

        End Function

        Public Sub SetRoleIDFieldValue(ByVal val As ColumnValue)
            SetValue(val, TableUtils.RoleIDColumn)
        End Sub

        ''' <summary>
        ''' Text goes through SetString with the column, unlike the numeric overloads, which wrap
        ''' the value in a ColumnValue unchanged.
        ''' </summary>
        Public Sub SetRoleIDFieldValue(ByVal val As String)
            SetString(val, TableUtils.RoleIDColumn)
        End Sub

        ''' <summary>
        ''' The value is stored as given, while RoleID and GetRoleIDFieldValue read it back through
        ''' ToInt32. A fraction or a number outside Int32 range is not rejected here.
        ''' </summary>
        Public Sub SetRoleIDFieldValue(ByVal val As Double)
            Dim newColumnValue As ColumnValue = New ColumnValue(val)
            SetValue(newColumnValue, TableUtils.RoleIDColumn)
        End Sub

        Public Sub SetRoleIDFieldValue(ByVal val As System.Decimal)
            Dim newColumnValue As ColumnValue = New ColumnValue(val)
            SetValue(newColumnValue, TableUtils.RoleIDColumn)
        End Sub

        Public Sub SetRoleIDFieldValue(ByVal val As System.Int64)
            Dim newColumnValue As ColumnValue = New ColumnValue(val)
            SetValue(newColumnValue, TableUtils.RoleIDColumn)
        End Sub

        ' strongly-typed getAccessor
        ' strongly-typed getAccessor
        ' strongly-typed getAccessor
        ' strongly-typed getAccessor
        ' strongly-typed getAccessor
        ' strongly-typed columnn accessor
        ' strongly-typed columnn accessor
        ' strongly-typed columnn accessor
        ' strongly-typed columnn accessor
        ' strongly-typed columnn accessor

        Public Function GetRoleValue() As ColumnValue
            GetRoleValue = Me.GetValue(TableUtils.RoleColumn)
        End Function


        '''<summary>
        ''' Methods to access underlying enumeration
        '''</summary>
        Public Function GetRoleFieldValue() As String

            GetRoleFieldValue = GetValue(TableUtils.RoleColumn).ToString()

        End Function

        Public Sub SetRoleFieldValue(ByVal val As ColumnValue)
            SetValue(val, TableUtils.RoleColumn)
        End Sub

        ''' <summary>
        ''' This overload wraps the string directly, while the Role property setter uses SetString.
        ''' These are two separate paths for the same column.
        ''' </summary>
        Public Sub SetRoleFieldValue(ByVal val As String)
            Dim newColumnValue As ColumnValue = New ColumnValue(val)
            SetValue(newColumnValue, TableUtils.RoleColumn)
        End Sub

#End Region

#Region "Convenience methods to get/set values of fields"

        '''<summary>
        '''convenience method to get/set the values of  fields
        '''</summary>
        Public Property RoleID() As Int32
            Get

                Return GetValue(TableUtils.RoleIDColumn).ToInt32()
            End Get
            Set(ByVal val As Int32)
                ' Unlike the string overload, an Int32 is wrapped directly and is not run through
                ' SetString.
                Dim newColumnValue As ColumnValue = New ColumnValue(val)
                SetValue(newColumnValue, TableUtils.RoleIDColumn)

            End Set
        End Property

        '''<summary>
        '''convenience method to identify if the field has ever been set in order to
        '''determine if we can write this value back to the database for optimized
        '''SQL that doesn't overwrite unmodified fields.
        '''</summary>
        Public ReadOnly Property RoleIDSpecified() As Boolean
            Get
                ' An explicit null counts as unspecified, the same as a value that was never set.
                Dim val As ColumnValue = GetValue(TableUtils.RoleIDColumn)
                If val Is Nothing OrElse val.IsNull Then
                    RoleIDSpecified = False
                Else
                    RoleIDSpecified = True
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns the column's default as its raw string, not converted to Int32.
        ''' </summary>
        Public ReadOnly Property RoleIDDefault() As String
            Get
                RoleIDDefault = TableUtils.RoleIDColumn.DefaultValue
            End Get
        End Property


        '''<summary>
        '''convenience method to get/set the values of  fields
        '''</summary>
        Public Property Role() As String
            Get

                Return GetValue(TableUtils.RoleColumn).ToString()
            End Get
            Set(ByVal val As String)
                Me.SetString(val, TableUtils.RoleColumn)
            End Set
        End Property

        '''<summary>
        '''convenience method to identify if the field has ever been set in order to
        '''determine if we can write this value back to the database for optimized
        '''SQL that doesn't overwrite unmodified fields.
        '''</summary>
        Public ReadOnly Property RoleSpecified() As Boolean
            Get
                ' As with RoleIDSpecified, a null value reads as not specified.
                Dim val As ColumnValue = GetValue(TableUtils.RoleColumn)
                If val Is Nothing OrElse val.IsNull Then
                    RoleSpecified = False
                Else
                    RoleSpecified = True
                End If
            End Get
        End Property

        Public ReadOnly Property RoleDefault() As String
            Get
                RoleDefault = TableUtils.RoleColumn.DefaultValue
            End Get
        End Property

#End Region

#Region "Convenience methods to get field names"

#End Region
    End Class

#Region "RolesRecord Class"

    '''<summary>
    ''' The CRecord implements the strongly-typed accessors and mutators
    ''' for the columns in the Roles table.
    '''</summary>
    <Serializable()> _
    Public Class RolesRecord
        Inherits BaseRolesRecord

        '''<summary>
        ''' Constructor for RolesRecord.
        '''</summary>
        Public Sub New()
            ' Public entry point for a new, empty Roles record. Existing ones are loaded through
            ' RolesTable.
            MyBase.New()
        End Sub

    End Class

#End Region

End Namespace
