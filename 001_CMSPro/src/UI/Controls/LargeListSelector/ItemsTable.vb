' Declares ItemsTable with an empty body, so every member comes from BaseItemsTable.
Namespace UI.Controls.LargeListSelector


#Region "ItemsTable Class"

	Public Class ItemsTable
		Inherits BaseItemsTable

	End Class

#End Region


End Namespace
