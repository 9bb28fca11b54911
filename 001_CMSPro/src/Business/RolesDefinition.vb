Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports BaseClasses
Imports BaseClasses.Data


Namespace Business
	
''' <summary>
''' The class has only shared members, so it is used without an instance. Besides the columns, the
''' XML also records the table name, the dbo owner, the connection name, the create, edit, delete
''' and view flags (all Y), a BinaryChecksum concurrency method and the stored procedure prefix.
''' Changing any of these therefore means editing that one string literal.
''' </summary>
Public Class RolesDefinition

		''' <summary>
		''' Column layout for the Roles table. RoleID is a required int that is the primary key, and
		''' Role is a required varchar of length 50. Edits here change what the parsing table
		''' classes build.
		''' </summary>
		Private Shared _DefinitionString as String = "<XMLDefinition Generator=""Iron Speed Designer"" Version=""5.2"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0"" Priority=""1"" ColumnNum=""0""><columnName>RoleID</columnName><columnUIName>Role</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>Y</columnIndex><columnUnique>Y</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>Y</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column><Column InternalName=""1"" Priority=""2"" ColumnNum=""1""><columnName>Role</columnName><columnUIName>Role</columnUIName><columnType>String</columnType><columnDBType>varchar</columnDBType><columnLengthSet>50</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column></ColumnDefinition><TableName>Roles</TableName><Version></Version><Owner>dbo</Owner><TableCodeName>Roles</TableCodeName><TableAliasName>Roles_</TableAliasName><ConnectionName>DatabaseCMSPro1</ConnectionName><canCreateRecords Source=""Database"">Y</canCreateRecords><canEditRecords Source=""Database"">Y</canEditRecords><canDeleteRecords Source=""Database"">Y</canDeleteRecords><canViewRecords Source=""Database"">Y</canViewRecords><ConcurrencyMethod>BinaryChecksum</ConcurrencyMethod><AppShortName>CMSPro</AppShortName><TableStoredProcPrefix>pCMSProRoles</TableStoredProcPrefix></XMLDefinition>"

		''' <summary>
		''' Returns the same shared string on every call, and callers parse it themselves.
		''' </summary>
		Public Shared Function GetXMLString() As String
				' .NET strings are immutable, so returning the field itself gives callers no way
				' to change the shared definition. Only an assignment to the private field inside
				' this class could change it, and nothing here makes one. Nothing here checks the
				' XML either, so a malformed edit to the literal is returned unchanged to every
				' caller.
				Return _DefinitionString
		End Function

End Class

End Namespace
