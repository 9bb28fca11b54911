' Declares an empty subclass of the user roles record control, inheriting all its behavior.
Imports Microsoft.VisualBasic
Imports BaseClasses.Web.UI.WebControls
Imports System.Web.UI

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Web.UI

Namespace UI.Controls.EditUserRolesPage

    Public Class UserRolesRecordControl
        Inherits BaseUserRolesRecordControl

    End Class
End Namespace
