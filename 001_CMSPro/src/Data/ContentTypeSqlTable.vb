' Adds no members; all content type adapter behavior comes from BaseContentTypeSqlTable.
Namespace Data

#Region "ContentTypeSqlTable Class"


    Public Class ContentTypeSqlTable
        Inherits BaseContentTypeSqlTable
    End Class

#End Region

End Namespace
