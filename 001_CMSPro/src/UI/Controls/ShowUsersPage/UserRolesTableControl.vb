Namespace UI.Controls.ShowUsersPage

#Region "Control Class"

    ''' <summary>
    ''' Table class for UserRolesTable; all behaviour comes from BaseUserRolesTableControl.
    ''' </summary>
    Public Class UserRolesTableControl
        Inherits BaseUserRolesTableControl

        ' All the methods and event handlers defined in this class will be used for 
        '   all the instances of the UserRolesTable table control.
        ' To define a method or an event handler for a control instance only, define them
        '   on the UserRolesTable_UserRolesTableControl class.

    End Class

#End Region

End Namespace
