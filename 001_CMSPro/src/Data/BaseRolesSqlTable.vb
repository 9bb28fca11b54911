Imports System
Imports System.Data.SqlClient
Imports BaseClasses
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Data

Namespace Data


''' <summary>
''' The BaseRolesSqlTable type provides an interface that represents the physical Roles database table,
''' and is used to query and update records in it.
''' </summary>
''' <remarks>
''' To obtain this DataAdapter use the <see cref="BaseRolesTable.DataAdapter"></see> property.
''' </remarks>
''' <seealso cref="BaseClasses.Data.SqlProvider.StoredProceduresSQLServerAdapter"/>

Public Class BaseRolesSqlTable
    Inherits StoredProceduresSQLServerAdapter


#Region "Constructors"

    ''' <summary>
    ''' Leaves the connection and application names to be assigned afterwards, as
    ''' BaseRolesTable.Initialize does.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets both names at construction instead.
    ''' </summary>
    Public Sub New(ByVal connectionName As String, ByVal applicationName As String)
        MyBase.New(connectionName, applicationName)
    End Sub

#End Region

End Class
End Namespace
