' Empty subclass; each user roles table row inherits all its behavior from
' BaseUserRolesTableControlRow.
Imports BaseClasses.Data

#Region "UserRolesTableControlRow Class"

Namespace UI.Controls.ShowUserRolesTablePage
Public Class UserRolesTableControlRow
    Inherits BaseUserRolesTableControlRow

End Class

End Namespace

#End Region  'UserRolesTableControlRow Class
