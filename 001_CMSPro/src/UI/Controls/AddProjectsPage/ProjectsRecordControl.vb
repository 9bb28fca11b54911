' Declares ProjectsRecordControl, which adds no members and inherits everything from
' BaseProjectsRecordControl.
Namespace UI.Controls.AddProjectsPage

#Region " ProjectsRecordControl Class "

Public Class ProjectsRecordControl
	Inherits BaseProjectsRecordControl
	
	
End Class

#End Region

End Namespace
