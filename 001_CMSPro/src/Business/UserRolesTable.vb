Imports BaseClasses.Data

Namespace Business


''' <summary>
''' The UserRolesTable class serves as a strongly typed singleton version
''' of the BaseUserRolesTable class.
'''
''' The CMSPro.Business.RolesRecord class defines the ORM layer for the
''' CMSPro.Business.BaseRolesTable class, which represents the database table Roles.
'''</summary>
<Serializable()> _
Public Class  UserRolesTable
		Inherits BaseUserRolesTable
		Implements System.Runtime.Serialization.ISerializable, BaseClasses.ISingleton

	''' <summary>
	''' The one shared instance. Shadows hides the base Instance, so callers that go through this
	''' type get the strongly typed singleton.
	''' </summary>
	Public Shared Shadows  ReadOnly Instance As UserRolesTable = New UserRolesTable()

	''' <summary>
	''' Private so that Instance stays the only object built in code.
	''' </summary>
	Private Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Only the helper type is written out, not the table's state.
	''' </summary>
	Protected Overridable Overloads Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		info.SetType(GetType(UserRolesTable_SerializationHelper))
	End Sub

	<Serializable()> _
	Private Class UserRolesTable_SerializationHelper
		Implements System.Runtime.Serialization.IObjectReference

		''' <summary>
		''' When deserialized, the helper is replaced by the existing Instance, so no second table
		''' object comes into being.
		''' </summary>
		Function GetRealObject(ByVal context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
			Return UserRolesTable.Instance
		End Function
	End Class

End Class


End Namespace
