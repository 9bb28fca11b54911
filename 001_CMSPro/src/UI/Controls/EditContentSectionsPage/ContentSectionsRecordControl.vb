' Declares a record control that adds no members and takes all its behavior from
' BaseContentSectionsRecordControl.
Namespace UI.Controls.EditContentSectionsPage

Public Class ContentSectionsRecordControl
  Inherits BaseContentSectionsRecordControl
        
End Class

End Namespace
