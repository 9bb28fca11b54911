Namespace UI.Controls.ShowContentSectionsPage


''' <summary>
''' The row's SaveData finds this control on the page by the ID ContentSectionsRecordControl and
''' casts it to this type. It reads DataSource.ContentSectionID from it.
''' </summary>
Public Class ContentSectionsRecordControl
        Inherits BaseContentSectionsRecordControl

    ' The BaseContentSectionsRecordControl implements the LoadData, DataBind and other
    ' methods to load and display the data in a table control.

    ' This is the ideal place to add your code customizations. For example, you can override the LoadData, 
    ' CreateWhereClause, DataBind, SaveData, GetUIData, and Validate methods.


End Class

''' <summary>
''' The row's SaveData and Delete find this parent by name and cast it to this type to set
''' DataChanged and ResetData.
''' </summary>
Public Class ContentUnitDefinitionTableControl
        Inherits BaseContentUnitDefinitionTableControl

    ' The BaseContentUnitDefinitionTableControl implements the LoadData, DataBind and other
    ' methods to load and display the data in a table control.

    ' This is the ideal place to add your code customizations. For example, you can override the LoadData, 
    ' CreateWhereClause, DataBind, SaveData, GetUIData, and Validate methods.


End Class

''' <summary>
''' One row of ContentUnitDefinitionTableControl. All behaviour comes from the base class.
''' </summary>
Public Class ContentUnitDefinitionTableControlRow
        Inherits BaseContentUnitDefinitionTableControlRow

    ' The BaseContentUnitDefinitionTableControlRow implements code for a ROW within the
    ' the ContentUnitDefinitionTableControl table.

    ' This is the ideal place to add your code customizations. For example, you can override the DataBind, 
    ' SaveData, GetUIData, and Validate methods.


End Class

End Namespace
