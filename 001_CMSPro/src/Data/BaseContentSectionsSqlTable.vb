' Supplies the stored-procedure SQL Server adapter for content sections data, with a constructor
' that passes a chosen connection name and application name to the base.
Namespace Data

#Region "BaseContentSectionsSqlTable Class"

    Public Class BaseContentSectionsSqlTable
        Inherits BaseClasses.Data.SqlProvider.StoredProceduresSQLServerAdapter

        Public Sub New()
        End Sub
    
        ' Constructor with user-specified connection name and application name
        Public Sub New(connectionName As String, applicationName As String)
            MyBase.New(connectionName, applicationName)
        End Sub

        
    End Class

#End Region

End Namespace
