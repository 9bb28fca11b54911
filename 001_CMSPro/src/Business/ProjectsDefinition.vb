' Holds the XML description of the Projects table and returns it through GetXMLString. A table
' class can pass this string to XmlTableDefinition, as BaseShowContentTablePageQuery does with its
' own definition string, to build its columns, primary key and connection settings.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports BaseClasses
Imports BaseClasses.Data
Imports CMSPro.Business
Namespace Business
	Public Class ProjectsDefinition
		''' <summary>
		''' The string lists four columns in ColumnNum order 0 to 3. ProjectID is an int identity
		''' primary key, marked computed and read-only. ProjectName and CMSHeading are required
		''' varchar columns of length 50, and ProjectURL is a required varchar of length 255. The
		''' string also gives the dbo owner, the connection name, create, edit, delete and view
		''' permissions, binary-checksum concurrency and a stored procedure prefix. Code such as the
		''' column properties in BaseShowContentTablePageQuery reads ColumnList by position, so
		''' reordering columns shifts those indexes.
		''' </summary>
		Private Shared _DefinitionString As String = "<XMLDefinition Generator=""Iron Speed Designer"" Version=""5.2"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0"" Priority=""1"" ColumnNum=""0""><columnName>ProjectID</columnName><columnUIName>Project</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>Y</columnIndex><columnUnique>Y</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>Y</columnPK><columnPermanent>N</columnPermanent><columnComputed>Y</columnComputed><columnIdentity>Y</columnIdentity><columnReadOnly>Y</columnReadOnly><columnRequired>N</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column><Column InternalName=""1"" Priority=""2"" ColumnNum=""1""><columnName>ProjectName</columnName><columnUIName>Project Name</columnUIName><columnType>String</columnType><columnDBType>varchar</columnDBType><columnLengthSet>50</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column><Column InternalName=""2"" Priority=""3"" ColumnNum=""2""><columnName>CMSHeading</columnName><columnUIName>CMS Heading</columnUIName><columnType>String</columnType><columnDBType>varchar</columnDBType><columnLengthSet>50</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column><Column InternalName=""3"" Priority=""4"" ColumnNum=""3""><columnName>ProjectURL</columnName><columnUIName>Project URL</columnUIName><columnType>Web Url</columnType><columnDBType>varchar</columnDBType><columnLengthSet>255</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column></ColumnDefinition><TableName>Projects</TableName><Version></Version><Owner>dbo</Owner><TableCodeName>Projects</TableCodeName><TableAliasName>Projects_</TableAliasName><ConnectionName>DatabaseCMSPro1</ConnectionName><canCreateRecords Source=""Database"">Y</canCreateRecords><canEditRecords Source=""Database"">Y</canEditRecords><canDeleteRecords Source=""Database"">Y</canDeleteRecords><canViewRecords Source=""Database"">Y</canViewRecords><ConcurrencyMethod>BinaryChecksum</ConcurrencyMethod><AppShortName>CMSPro</AppShortName><TableStoredProcPrefix>pCMSProProjects</TableStoredProcPrefix></XMLDefinition>"
		
		''' <summary>
		''' Returns the shared string itself. Strings are immutable, so callers cannot change the
		''' definition through the result.
		''' </summary>
		Public Shared Function GetXMLString() As String
			Dim result As String = _DefinitionString
			Return result
		End Function
	End Class
End Namespace
