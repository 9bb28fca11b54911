' Declares a user-roles record control class with no members of its own, so all its behavior is
' inherited from BaseUserRolesRecordControl.
#Region "Imports statements"

Option Strict On
Imports System.Web
Imports BaseClasses.Web.UI.WebControls

#End Region


Namespace UI.Controls.AddUserRolesPage

#Region "Section 2: Do not modify this section."

Public Class UserRolesRecordControl
        Inherits BaseUserRolesRecordControl
#Region "Section 3: Do not modify this section."

#End Region

End Class

#End Region

End Namespace
