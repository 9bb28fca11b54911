' Supplies the XML table definition for the ContentUnitTypes table as one shared string that
' GetXMLString returns unchanged. In BaseContentSectionsTable, a sibling definition string of this
' kind is parsed by XmlTableDefinition to fill the table definition and connection name. This
' class only stores and hands out the text.
#Region " Imports "
Imports System
Imports System.Collections

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports CMSPro.Data


#End Region

Namespace Business

	''' <summary>
	''' Holds no instance state; all access goes through the shared members.
	''' </summary>
	Public Class ContentUnitTypesDefinition
	
		''' <summary>
		''' Defines two columns in order. ContentUnitTypeID is an int primary key that is required,
		''' unique and not an identity column. ContentUnitType is a required varchar of length 50.
		''' The string also names connection DatabaseCMSPro1, owner dbo and BinaryChecksum
		''' concurrency, and allows create, edit, delete and view.
		''' </summary>
		Private Shared _DefinitionString As String = "<XMLDefinition Generator=""Iron Speed Designer"" Version=""5.2"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0"" Priority=""1"" ColumnNum=""0""><columnName>ContentUnitTypeID</columnName><columnUIName>Content Unit Type</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>Y</columnIndex><columnUnique>Y</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>Y</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column><Column InternalName=""1"" Priority=""2"" ColumnNum=""1""><columnName>ContentUnitType</columnName><columnUIName>Content Unit Type</columnUIName><columnType>String</columnType><columnDBType>varchar</columnDBType><columnLengthSet>50</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column></ColumnDefinition><TableName>ContentUnitTypes</TableName><Version></Version><Owner>dbo</Owner><TableCodeName>ContentUnitTypes</TableCodeName><TableAliasName>ContentUnitTypes_</TableAliasName><ConnectionName>DatabaseCMSPro1</ConnectionName><canCreateRecords Source=""Database"">Y</canCreateRecords><canEditRecords Source=""Database"">Y</canEditRecords><canDeleteRecords Source=""Database"">Y</canDeleteRecords><canViewRecords Source=""Database"">Y</canViewRecords><ConcurrencyMethod>BinaryChecksum</ConcurrencyMethod><AppShortName>CMSPro</AppShortName><TableStoredProcPrefix>pCMSProContentUnitTypes</TableStoredProcPrefix></XMLDefinition>"
	
		Public Shared Function GetXMLString() As String
	
			' Returns the same string on every call; nothing here parses or checks it.
			Return _DefinitionString
  
		End Function  
  
	End Class
  
End Namespace
