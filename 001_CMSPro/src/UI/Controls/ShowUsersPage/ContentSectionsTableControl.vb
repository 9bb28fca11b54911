Namespace UI.Controls.ShowUsersPage

#Region "Control Class"

    ''' <summary>
    ''' Table class for ContentSectionsTable; all behaviour comes from
    ''' BaseContentSectionsTableControl.
    ''' </summary>
    Public Class ContentSectionsTableControl
        Inherits BaseContentSectionsTableControl

        ' All the methods and event handlers defined in this class will be used for 
        '   all the instances of the ContentSectionsTable table control.
        ' To define a method or an event handler for a control instance only, define them
        '   on the ContentSectionsTable_ContentSectionsTableControl class.

    End Class

#End Region

End Namespace
