#Region "Imports statements"



#End Region

Namespace Business
	
''' <summary>
''' The ContentTypeRecord object maps to a single record in table <b>Content Types</b>.
''' </summary>
<Serializable()> _
Public Class ContentTypeRecord
    Inherits BaseContentTypeRecord

	''' <summary>
	''' Row fields and behavior come from BaseContentTypeRecord.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub

End Class

End Namespace
