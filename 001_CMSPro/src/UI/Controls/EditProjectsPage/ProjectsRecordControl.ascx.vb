' Empty subclass of BaseProjectsRecordControl, so all its behaviour is inherited from that base.
Imports System.Data.SqlClient
Imports BaseClasses.Data

Namespace UI.Controls.EditProjectsPage

#Region " ProjectsRecordControl Class "

Public Class ProjectsRecordControl
	Inherits BaseProjectsRecordControl
	
	
End Class

#End Region

End Namespace
