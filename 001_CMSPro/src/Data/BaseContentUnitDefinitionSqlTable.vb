#Region "Imports statements"

Imports BaseClasses
Imports BaseClasses.Data
Imports CMSPro.Business

#End Region

Namespace Data

    ''' <summary>
    ''' Adds only constructors. Data access comes from StoredProceduresSQLServerAdapter, and both
    ''' overloads pass their arguments unchanged to the base constructor.
    ''' </summary>
    Public Class BaseContentUnitDefinitionSqlTable
        Inherits SqlProvider.StoredProceduresSQLServerAdapter


#Region "Constructors"

        ''' <summary>
        ''' Creates new SqlTable object associated with the database table
        ''' using the connection and the default application schema
        ''' given in the system configuration file.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Creates new SqlTable object associated with the database table
        ''' using the given connection name for the database and application schema 
        ''' specified in the system configuration file.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal connectionName As String, ByVal applicationName As String)
            MyBase.New(connectionName, applicationName)

        End Sub

#End Region


    End Class

End Namespace
