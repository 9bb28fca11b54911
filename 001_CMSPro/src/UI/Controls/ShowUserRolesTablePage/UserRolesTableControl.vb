' Empty subclass; the user roles table control inherits everything from BaseUserRolesTableControl.
Imports BaseClasses.Data

#Region "UserRolesTableControl Class"

Namespace UI.Controls.ShowUserRolesTablePage
Public Class UserRolesTableControl
	Inherits BaseUserRolesTableControl

End Class

End Namespace

#End Region  'UserRolesTableControl Class
