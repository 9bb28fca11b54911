#Region "Imports statements"



#End Region

Namespace Business
	
''' <summary>
''' The UserRolesRecord object maps to a single record in table <b>UserRoles</b>.
''' </summary>
<Serializable()> _
Public Class UserRolesRecord
    Inherits BaseUserRolesRecord

	''' <summary>
	''' Row fields and behavior come from BaseUserRolesRecord.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub

End Class

End Namespace
