Option Strict On
Imports BaseClasses.Utils

Namespace UI.Controls.EditContentUnitDefinitionPage

    Partial Class ContentUnitDefinitionRecordControl
        Inherits BaseContentUnitDefinitionRecordControl

#Region "Event Handlers"
        ' The Event Handlers have been moved to the BaseClass.
        ' This would help in easy up-gradation of the user control later.

        ' ContentSection_SelectedIndexChanged is defined in the BaseClass.
        ' OrderBy_SelectedIndexChanged is defined in the BaseClass.

#End Region
    End Class

End Namespace
