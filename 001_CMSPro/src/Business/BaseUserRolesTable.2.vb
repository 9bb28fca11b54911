Imports Microsoft.VisualBasic
Imports BaseClasses.Data
Imports CMSPro.Business

Namespace Business
	
' This class is the base class for any tables that need to calculate their own
' filter criteria.  It is not necessary to have queries on every table, but
' for tables that require a custom query, you will want to do these things:
' 1. specify a non-standard base class for this class
' 2. override the DefineQuery and WrapTable methods below to customize the query
Public Class BaseUserRolesTable
	Inherits DBTable
	
	' This method returns a reference to the instance of UserRolesTable.
	Public Shared Function GetInstance() As UserRolesTable
		' Hands back the class-level UserRolesTable.Instance, so callers share one table object
		' instead of creating one per call.
		Return(UserRolesTable.Instance)
	End Function	
	
	''' <summary>
	''' The names are set before InitClass, which binds "UserRoles" rows to BaseUserRolesRecord.
	''' </summary>
	Sub New()
		' call class specific constants
		Me._tableName = "UserRoles"
		Me._InstanceName = "CMSPro.Business.UserRolesTable"
			
		' initialize the table
		' and the Column objects defined in this table
		Me.InitClass(GetType(BaseUserRolesRecord), GetType(UserRolesTable), "UserRoles")
	End Sub
End Class
End Namespace
