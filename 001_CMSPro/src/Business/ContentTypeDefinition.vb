' Holds a fixed XML description of the ContentType table and hands it out through one shared
' method. The XML lists two columns: ContentTypeID, a required integer primary key, and
' ContentType, a required non-null varchar of length 50. It also gives the table name, owner,
' connection name, the create, edit, delete and view permissions, checksum-based concurrency and a
' stored procedure prefix. Nothing in this class parses the text; callers read the string as it
' is.
Namespace Business

    Public Class ContentTypeDefinition

#Region "XML Definition"

        ''' <summary>
        ''' The doubled quotes are Visual Basic escapes, so the stored text has ordinary double
        ''' quotes around its attribute values. The empty strings before and after the XML add
        ''' nothing to it.
        ''' </summary>
        Private Shared _DefinitionString As String = "" & _
           "<XMLDefinition Generator=""Iron Speed Designer"" Version=""5.2"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0"" Priority=""1"" ColumnNum=""0""><columnName>ContentTypeID</columnName><columnUIName>Content Type</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>Y</columnIndex><columnUnique>Y</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>Y</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>N</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column><Column InternalName=""1"" Priority=""2"" ColumnNum=""1""><columnName>ContentType</columnName><columnUIName>Content Type</columnUIName><columnType>String</columnType><columnDBType>varchar</columnDBType><columnLengthSet>50</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column></ColumnDefinition><TableName>ContentType</TableName><Version>1</Version><Owner>dbo</Owner><TableCodeName>ContentType</TableCodeName><TableAliasName>ContentType_</TableAliasName><ConnectionName>DatabaseCMSPro1</ConnectionName><canCreateRecords Source=""Database"">Y</canCreateRecords><canEditRecords Source=""Database"">Y</canEditRecords><canDeleteRecords Source=""Database"">Y</canDeleteRecords><canViewRecords Source=""Database"">Y</canViewRecords><ConcurrencyMethod>BinaryChecksum</ConcurrencyMethod><AppShortName>CMSPro</AppShortName><TableStoredProcPrefix>pCMSProContentType</TableStoredProcPrefix></XMLDefinition>" & _
           ""

#End Region

        ''' <summary>
        ''' Returns the same shared string on every call, so all callers see one definition.
        ''' </summary>
        Public Shared Function GetXMLString() As String
            Return _DefinitionString
        End Function


    End Class

End Namespace
