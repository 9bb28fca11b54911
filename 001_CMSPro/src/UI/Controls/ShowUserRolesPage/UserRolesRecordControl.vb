' Declares an empty user roles record control that inherits all its behavior from its base class.
Namespace UI.Controls.ShowUserRolesPage

    Public Class UserRolesRecordControl
        Inherits BaseUserRolesRecordControl

    End Class
End Namespace
