' Adds no members; all users adapter behavior comes from BaseUsersSqlTable.
Namespace Data

#Region "UsersSqlTable Class"


    Public Class UsersSqlTable
        Inherits BaseUsersSqlTable
    End Class

#End Region

End Namespace
