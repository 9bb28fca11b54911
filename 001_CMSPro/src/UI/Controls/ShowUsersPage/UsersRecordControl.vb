Namespace UI.Controls.ShowUsersPage

#Region "Record Class"

    ''' <summary>
    ''' Record class for Users; all behaviour comes from BaseUsersRecordControl.
    ''' </summary>
    Public Class UsersRecordControl
        Inherits BaseUsersRecordControl

        ' All the methods and event handlers defined in this class will be used for 
        '   all the instances of the Users table record control.
        ' To define a method or an event handler for a particular record control instance, define them
        '   on the Users_UsersRecordControl class.

    End Class
#End Region

End Namespace
