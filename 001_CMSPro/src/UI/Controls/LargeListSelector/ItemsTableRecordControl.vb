' Declares ItemsTableRecordControl with an empty body, so every member comes from
' BaseItemsTableRecordControl.
Namespace UI.Controls.LargeListSelector


#Region "ItemsTableRecordControl Class"

	Public Class ItemsTableRecordControl
		Inherits BaseItemsTableRecordControl

	End Class

#End Region


End Namespace
