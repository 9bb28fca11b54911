' Subclasses StoredProceduresSQLServerAdapter and adds only two constructors, each passing its
' arguments straight to the base.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Utils
Namespace Data
''' <summary>
''' This adapter for content adds only constructors to StoredProceduresSQLServerAdapter.
''' </summary>
Public Class BaseContentSqlTable
	Inherits StoredProceduresSQLServerAdapter
    
#Region "Constructors"
	Public Sub New()
		MyBase.New()
    	End Sub
	''' <summary>
	''' Hands the connection and application names unchanged to the base adapter.
	''' </summary>
	Public Sub New(connectionName As String, applicationName As String)
MyBase.New(connectionName, applicationName)
    	End Sub

#End Region
End Class

End Namespace
