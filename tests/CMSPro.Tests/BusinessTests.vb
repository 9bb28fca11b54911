''' <summary>
''' The business and data layers on a fresh demo database, called as the pages call them.
''' </summary>
Public Class BusinessTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so EnsureFresh runs ahead of every
    ''' test rather than once for the whole class.
    ''' </summary>
    Public Sub New()
        TestDatabase.EnsureFresh()
    End Sub

    Private Shared Function NewProject(ByVal name As String) As ProjectsRecord
        Dim rec As New ProjectsRecord()
        rec.ProjectName = name
        rec.ProjectURL = "http://" & name & ".example.com/"
        rec.Save()
        Return rec
    End Function

    <Fact>
    Public Sub ProjectIsAddedReadChangedAndDeleted()
        Dim rec As ProjectsRecord = NewProject("crud")
        Assert.True(rec.ProjectID > 2)
        ' The key is kept as XML text because GetRecord takes that form, and XmlToKey turns it
        ' back into a KeyValue for DeleteRecord.
        Dim key As String = rec.GetID().ToXmlString()

        Dim read As ProjectsRecord = ProjectsTable.GetRecord(key, True)
        Assert.Equal("crud", read.ProjectName)
        ' CMSHeading is never set on the new project, so this checks the value a saved record
        ' carries when that field is left unset.
        Assert.Equal("Content Management System", read.CMSHeading)
        read.ProjectName = "crud changed"
        Assert.True(read.IsAnyValueChanged)
        read.Save()
        Assert.Equal("crud changed", TestDatabase.Scalar("SELECT ProjectName FROM Projects WHERE ProjectID = " & rec.ProjectID))

        ProjectsTable.DeleteRecord(KeyValue.XmlToKey(key))
        Assert.Equal("0", TestDatabase.Scalar("SELECT COUNT(*) FROM Projects WHERE ProjectID = " & rec.ProjectID))
    End Sub

    ''' <summary>
    ''' Page indexes start at 0. With a page size of 2, project 1's three sections sorted by name
    ''' give two rows on page 0 and the remaining one on page 1.
    ''' </summary>
    <Fact>
    Public Sub GetRecordsFiltersSortsAndPages()
        Dim wc As New WhereClause()
        wc.iAND(ContentSectionsTable.ProjectID, BaseFilter.ComparisonOperator.EqualsTo, "1")
        Dim orderBy As New OrderBy(False, True)
        orderBy.Add(ContentSectionsTable.SectionName, OrderByItem.OrderDir.Asc)

        Assert.Equal(3, ContentSectionsTable.GetRecordCount(wc))
        Dim firstPage As ContentSectionsRecord() = ContentSectionsTable.GetRecords(wc, orderBy, 0, 2)
        Dim secondPage As ContentSectionsRecord() = ContentSectionsTable.GetRecords(wc, orderBy, 1, 2)
        Assert.Equal({"About Us", "Home Page"}, firstPage.Select(Function(r) r.SectionName).ToArray())
        Assert.Equal({"News"}, secondPage.Select(Function(r) r.SectionName).ToArray())
    End Sub

    <Fact>
    Public Sub VirtualQueryJoinsDefinitionsToTheirSections()
        Dim wc As New WhereClause()
        wc.iAND(ContentUnitDefinitionTablePageQuery.ContentSectionID_ContentSections, BaseFilter.ComparisonOperator.EqualsTo, "2")
        Dim rows As ContentUnitDefinitionTablePageRecord() = ContentUnitDefinitionTablePageQuery.GetRecords(wc, Nothing, 0, 10)
        Assert.Single(rows)
        Assert.Equal("Latest News", rows(0).ContentUnitDescription_ContentUnitDefinition)
        Assert.Equal(2, rows(0).ContentSection_ContentUnitDefinition)
    End Sub

    ''' <summary>
    ''' Format on a foreign-key column returns the display text of the linked row, not the stored
    ''' id.
    ''' </summary>
    <Fact>
    Public Sub ForeignKeyShowsItsDisplayColumn()
        Dim section As ContentSectionsRecord = ContentSectionsTable.GetRecord("1", False)
        Assert.Equal("Mark Manager", section.Format(ContentSectionsTable.ContentOwner))
    End Sub

    ''' <summary>
    ''' Two reads with no change between them must give the same checksum. A save through another
    ''' copy of the record must change it.
    ''' </summary>
    <Fact>
    Public Sub ChecksumTellsAChangeMadeSinceTheRecordWasRead()
        Dim rec As ProjectsRecord = NewProject("checksum")
        Dim key As String = rec.GetID().ToXmlString()
        Dim checkSum As String = ProjectsTable.GetRecord(key, True).GetCheckSumValue().Value
        Assert.Equal(checkSum, ProjectsTable.GetRecord(key, True).GetCheckSumValue().Value)

        Dim other As ProjectsRecord = ProjectsTable.GetRecord(key, True)
        other.ProjectURL = "http://elsewhere.example.com/"
        other.Save()
        Assert.NotEqual(checkSum, ProjectsTable.GetRecord(key, True).GetCheckSumValue().Value)
    End Sub

    ''' <summary>
    ''' The Finally clause makes EndTransaction run even if NewProject throws, so the depth
    ''' StartTransaction raised falls back to zero and the scope closes. The count is read only
    ''' after that.
    ''' </summary>
    <Fact>
    Public Sub RolledBackTransactionLeavesNoRow()
        Try
            DbUtils.StartTransaction()
            NewProject("rolled back")
            DbUtils.RollBackTransaction()
        Finally
            DbUtils.EndTransaction()
        End Try
        Assert.Equal("0", TestDatabase.Scalar("SELECT COUNT(*) FROM Projects WHERE ProjectName = 'rolled back'"))
    End Sub

End Class
