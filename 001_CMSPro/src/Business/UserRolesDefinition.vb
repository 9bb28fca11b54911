' Holds a fixed XML description of the UserRoles table and hands it out through a shared accessor,
' so nothing needs an instance to read it. The description lists four integer columns: an identity
' primary key that is computed and read-only, then UserID, RoleID and ProjectID. Each of those
' three is required and not null, and is tied by an explicit foreign key to the users, roles or
' projects table, with the column shown in lookups. The description also gives the owner, the
' connection name, full create, edit, delete and view rights, and checksum-based concurrency. It
' marks the table as a role table whose role and user columns are RoleID and UserID.
Imports Microsoft.VisualBasic
Imports BaseClasses


Namespace Business
    '''<summary>
    ''' Contains the XMLDefinition for table UserRoles
    '''</summary>
    Public Class UserRolesDefinition

        ''' <summary>
        ''' Built once, when the type is first used, and held in one shared copy, so any edit here
        ''' changes what every caller of GetXMLString receives. The doubled quotes are Visual Basic
        ''' escapes for the attribute quotes in the XML. Because ProjectID is required alongside
        ''' UserID and RoleID, each user-role row is tied to a specific project.
        ''' </summary>
        Private Shared _DefinitionString As String = "<XMLDefinition Generator=""Iron Speed Designer"" Version=""5.2"" Type=""USER""><ColumnDefinition><Column InternalName=""0"" Priority=""1"" ColumnNum=""0""><columnName>UserRoleID</columnName><columnUIName>User Role</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>Y</columnIndex><columnUnique>Y</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>Y</columnPK><columnPermanent>N</columnPermanent><columnComputed>Y</columnComputed><columnIdentity>Y</columnIdentity><columnReadOnly>Y</columnReadOnly><columnRequired>N</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column><Column InternalName=""1"" Priority=""2"" ColumnNum=""1""><columnName>UserID</columnName><columnUIName>User</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName><foreignKey><columnFKName>FK_UserRoles_users</columnFKName><columnFKTable>CMSPro.Business.UsersTable, App_Code</columnFKTable><columnFKOwner>dbo</columnFKOwner><columnFKColumn>UserID</columnFKColumn><columnFKColumnDisplay>LastName</columnFKColumnDisplay><foreignKeyType>Explicit</foreignKeyType></foreignKey></Column><Column InternalName=""2"" Priority=""3"" ColumnNum=""2""><columnName>RoleID</columnName><columnUIName>Role</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName><foreignKey><columnFKName>FK_UserRoles_Roles</columnFKName><columnFKTable>CMSPro.Business.RolesTable, App_Code</columnFKTable><columnFKOwner>dbo</columnFKOwner><columnFKColumn>RoleID</columnFKColumn><columnFKColumnDisplay>Role</columnFKColumnDisplay><foreignKeyType>Explicit</foreignKeyType></foreignKey></Column><Column InternalName=""3"" Priority=""4"" ColumnNum=""3""><columnName>ProjectID</columnName><columnUIName>Project</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName><foreignKey><columnFKName>FK_UserRoles_Projects</columnFKName><columnFKTable>CMSPro.Business.ProjectsTable, App_Code</columnFKTable><columnFKOwner>dbo</columnFKOwner><columnFKColumn>ProjectID</columnFKColumn><columnFKColumnDisplay>ProjectName</columnFKColumnDisplay><foreignKeyType>Explicit</foreignKeyType></foreignKey></Column></ColumnDefinition><TableName>UserRoles</TableName><Version></Version><Owner>dbo</Owner><TableCodeName>UserRoles</TableCodeName><TableAliasName>UserRoles_</TableAliasName><ConnectionName>DatabaseCMSPro1</ConnectionName><canCreateRecords Source=""Database"">Y</canCreateRecords><canEditRecords Source=""Database"">Y</canEditRecords><canDeleteRecords Source=""Database"">Y</canDeleteRecords><canViewRecords Source=""Database"">Y</canViewRecords><ConcurrencyMethod>BinaryChecksum</ConcurrencyMethod><AppShortName>CMSPro</AppShortName><TableStoredProcPrefix>pCMSProUserRoles</TableStoredProcPrefix><IsRoleTable>Y</IsRoleTable><RoleRoleID>RoleID</RoleRoleID><RoleUserID>UserID</RoleUserID></XMLDefinition>"

        ''' <summary>
        ''' Parses nothing and checks nothing; callers that need column or foreign-key details must
        ''' read them from the returned XML themselves.
        ''' </summary>
        Public Shared Function GetXMLString() As String
            ' Returns the same shared string on every call. Strings cannot be changed in place, so
            ' a caller cannot alter the stored definition through this value.
            Return _DefinitionString
        End Function
        ''' <summary>
        ''' Does no work and sets no fields, because all data in this class lives in the shared
        ''' field above.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class
End Namespace
