' Row control for the content unit grid, adding nothing to its base.
Namespace UI.Controls.AddContentUnitDefinitionPage

Public Class ContentUnitTableControlRow
	Inherits BaseContentUnitTableControlRow
		
End Class
	
End Namespace
