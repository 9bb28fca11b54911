' Adapter class based on StoredProceduresSQLServerAdapter. The second constructor passes the
' connection and application names to the base class. The parameterless constructor calls the base
' constructor with no arguments.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Data.SqlProvider
Imports CMSPro.Business
Imports System.Data.SqlClient

Namespace Data

	Public Class BaseContentUnitSqlTable
		Inherits StoredProceduresSQLServerAdapter
		' Methods
		Public Sub New()
		End Sub

        Public Sub New(ByVal connectionName As String, ByVal applicationName As String)
            MyBase.New(connectionName, applicationName)
        End Sub


	End Class

End Namespace
