Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports BaseClasses
Imports BaseClasses.Data
Imports CMSPro.Business
Namespace Business
	''' <summary>
	''' Keeps the full schema of the ContentSections table as one XML document in a shared string
	''' field, and hands it out unchanged through a single shared function. The field is set by its
	''' initializer when the type is first used, so every caller reads the same text, and nothing in
	''' the class parses or alters it. Callers get the raw XML and must read it themselves. It has a
	''' ColumnDefinition block with one Column element per column, holding Y/N flags for primary
	''' key, identity, read-only and required. Table-level elements follow for owner, alias,
	''' connection, create/edit/delete/view permissions, concurrency method and stored-procedure
	''' prefix. Inside the literal each doubled quote stands for one quote character in the XML, so
	''' edits must keep that escaping and keep the document well formed, or callers will receive
	''' text that is no longer valid XML.
	''' </summary>
	Public Class ContentSectionsDefinition
		''' <summary>
		''' Schema for the ContentSections table. ContentSectionID is the identity primary key and
		''' is read-only. ProjectID is a required foreign key to ProjectsTable.ProjectID and shows
		''' ProjectName. SectionName is a required varchar(255) column. ContentOwner is a required
		''' int foreign key to UsersTable.UserID and shows fullname. Both foreign-key targets are
		''' named as types in App_Code, so renaming those classes breaks the lookup. Uses
		''' BinaryChecksum concurrency, the DatabaseCMSPro1 connection and the
		''' pCMSProContentSections prefix.
		''' </summary>
		Private Shared _DefinitionString As String = "<XMLDefinition Generator=""Iron Speed Designer"" Version=""5.2"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0"" Priority=""1"" ColumnNum=""0""><columnName>ContentSectionID</columnName><columnUIName>Content Section</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>Y</columnIndex><columnUnique>Y</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>Y</columnPK><columnPermanent>N</columnPermanent><columnComputed>Y</columnComputed><columnIdentity>Y</columnIdentity><columnReadOnly>Y</columnReadOnly><columnRequired>N</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column><Column InternalName=""1"" Priority=""2"" ColumnNum=""1""><columnName>ProjectID</columnName><columnUIName>Project</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName><foreignKey><columnFKName>FK_ContentSections_Projects</columnFKName><columnFKTable>CMSPro.Business.ProjectsTable, App_Code</columnFKTable><columnFKOwner>dbo</columnFKOwner><columnFKColumn>ProjectID</columnFKColumn><columnFKColumnDisplay>ProjectName</columnFKColumnDisplay><foreignKeyType>Explicit</foreignKeyType></foreignKey></Column><Column InternalName=""2"" Priority=""3"" ColumnNum=""2""><columnName>SectionName</columnName><columnUIName>Section Name</columnUIName><columnType>String</columnType><columnDBType>varchar</columnDBType><columnLengthSet>255</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column><Column InternalName=""3"" Priority=""4"" ColumnNum=""3""><columnName>ContentOwner</columnName><columnUIName Source=""User"">Content Owner</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault Source=""User""></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed Source=""User"">N</columnComputed><columnIdentity Source=""User"">N</columnIdentity><columnReadOnly Source=""User"">N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName><foreignKey><columnFKName>FK_ContentSections_users</columnFKName><columnFKTable>CMSPro.Business.UsersTable, App_Code</columnFKTable><columnFKOwner>dbo</columnFKOwner><columnFKColumn>UserID</columnFKColumn><columnFKColumnDisplay>fullname</columnFKColumnDisplay><foreignKeyType>Explicit</foreignKeyType></foreignKey><columnCodeName></columnCodeName><InternalName>3</InternalName><columnTableClassName></columnTableClassName></Column></ColumnDefinition><TableName>ContentSections</TableName><Version></Version><Owner>dbo</Owner><TableCodeName>ContentSections</TableCodeName><TableAliasName>ContentSections_</TableAliasName><ConnectionName>DatabaseCMSPro1</ConnectionName><canCreateRecords Source=""Database"">Y</canCreateRecords><canEditRecords Source=""Database"">Y</canEditRecords><canDeleteRecords Source=""Database"">Y</canDeleteRecords><canViewRecords Source=""Database"">Y</canViewRecords><ConcurrencyMethod>BinaryChecksum</ConcurrencyMethod><AppShortName>CMSPro</AppShortName><TableStoredProcPrefix>pCMSProContentSections</TableStoredProcPrefix></XMLDefinition>"
		
		''' <summary>
		''' Returns the shared definition text. Because strings are immutable, every call yields the
		''' same unchanged value.
		''' </summary>
		Public Shared Function GetXMLString() As String
			' The local holds the same reference as the shared field, so no new string is built
			' per call. The field is private and is only read here, never reassigned, so the value
			' stays fixed for as long as the type is loaded.
			Dim result As String = _DefinitionString
			' Returns the text exactly as stored: all four column entries and every table-level
			' setting, including the ContentOwner elements marked Source="User" and the permission
			' flags marked Source="Database". Nothing is filtered here by caller, permission or
			' connection, so any such checks must be made by code that reads the returned XML.
			Return result
		End Function
	End Class
End Namespace
