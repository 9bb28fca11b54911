' Exposes one shared ContentUnitTable through Instance, created once by the private constructor.
' Serializing the table records only a helper type. On deserialization, the helper's GetRealObject
' hands back the existing Instance, so no second table is created.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses.Data
Imports CMSPro.Business
Imports BaseClasses.Utils

Namespace Business
	
	
	<Serializable()> _
	Public Class ContentUnitTable
		Inherits BaseContentUnitTable
		Implements System.Runtime.Serialization.ISerializable, BaseClasses.ISingleton
		
#Region "ISerializable Members"

		Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
			' Only the helper's type is written and no field values, so none of this object's
			' state travels in the stream.
			info.SetType(GetType(ContentUnitTable_SerializationHelper))
		End Sub

		<Serializable()> _
		Private Class ContentUnitTable_SerializationHelper
			Implements System.Runtime.Serialization.IObjectReference

			Public Function GetRealObject(ByVal context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
				Return ContentUnitTable.Instance
			End Function
		End Class

#End Region

		''' <summary>
		''' Built when the class is first used and shared by every caller.
		''' </summary>
		Public Shared ReadOnly Instance As ContentUnitTable = New ContentUnitTable()

		Private Sub New()
			MyBase.New()
		End Sub
		
	End Class
	
End Namespace
