Namespace UI.Controls.ShowUsersPage

#Region "Row Class"

    ''' <summary>
    ''' Row class for UserRolesTable; all behaviour comes from BaseUserRolesTableControlRow.
    ''' </summary>
    Public Class UserRolesTableControlRow
        Inherits BaseUserRolesTableControlRow

        ' All the methods and event handlers defined in this class will be used for 
        '   each of the rows in the UserRolesTable table.
        ' To define a method or an event handler for a particular row, please define them
        '   in the UserRolesTable_UserRolesTableControlRow class.

    End Class

#End Region

End Namespace
