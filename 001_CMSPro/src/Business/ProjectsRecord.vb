#Region "Imports statements"



#End Region

Namespace Business
	
''' <summary>
''' The ProjectsRecord object maps to a single record in table <b>Projects</b>.
''' </summary>
<Serializable()> _
Public Class ProjectsRecord
    Inherits BaseProjectsRecord

	''' <summary>
	''' Row fields and behavior come from BaseProjectsRecord.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub

End Class

End Namespace
