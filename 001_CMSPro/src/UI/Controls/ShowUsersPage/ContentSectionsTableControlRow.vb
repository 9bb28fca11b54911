Namespace UI.Controls.ShowUsersPage

#Region "Row Class"

    ''' <summary>
    ''' Row class for ContentSectionsTable; all behaviour comes from
    ''' BaseContentSectionsTableControlRow.
    ''' </summary>
    Public Class ContentSectionsTableControlRow
        Inherits BaseContentSectionsTableControlRow

        ' All the methods and event handlers defined in this class will be used for 
        '   each of the rows in the ContentSectionsTable table.
        ' To define a method or an event handler for a particular row, please define them
        '   in the ContentSectionsTable_ContentSectionsTableControlRow class.

    End Class

#End Region

End Namespace
