Imports System
Imports System.Data.Common


Imports BaseClasses.Data.SqlProvider
Imports CMSPro.Business

Namespace Data

	''' <summary>
	''' The BaseUserRolesSqlTable class contains the default implementation of database
	''' operations (such as Select, Insert, Update, and Delete). The UserRolesSqlTable class
	''' extends this class and can override these methods if changes are 
	''' required.
	'''
	''' </summary>
	Public Class BaseUserRolesSqlTable
		Inherits StoredProceduresSQLServerAdapter
		
		''' <summary>
		''' Uses the stored-procedure adapter's parameterless setup.
		''' </summary>
		Public Sub New()
			MyBase.New()
		End Sub			
		
		''' <summary>
		''' Passes an explicit connection name and application name to the adapter unchanged.
		''' </summary>
		Public Sub New(ByVal connectionName As String, ByVal applicationName As String)
			MyBase.New(connectionName, applicationName)
		End Sub	
	
	End Class ' End BaseUserRolesSqlTable class.
End Namespace
