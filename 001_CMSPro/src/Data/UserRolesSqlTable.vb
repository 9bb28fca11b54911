' Subclass of BaseUserRolesSqlTable that adds only a public parameterless constructor.
Namespace Data

Public Class UserRolesSqlTable
	Inherits BaseUserRolesSqlTable

	Public Sub New()
		MyBase.New()
	End Sub

End Class
End Namespace
