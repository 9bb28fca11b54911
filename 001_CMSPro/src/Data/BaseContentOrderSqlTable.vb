' Subclasses the stored-procedure SQL Server adapter with two constructors, a default one and one
' taking connection and application names, that pass straight to the base.
Imports Microsoft.VisualBasic
Imports BaseClasses.Data
Imports CMSPro.Business
Imports CMSPro.Data


Namespace Data
Public Class BaseContentOrderSqlTable
    Inherits SqlProvider.StoredProceduresSQLServerAdapter

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal connectionName As String, ByVal applicationName As String)
        MyBase.New(connectionName, applicationName)
    End Sub


End Class


End Namespace
