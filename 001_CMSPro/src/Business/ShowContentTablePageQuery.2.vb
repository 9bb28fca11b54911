#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Data.SqlProvider
	Imports CMSPro.Data


#End Region


Namespace Business


''' <summary>
''' The ShowContentTablePageQuery defines the methods that are used to run queries
''' against the database.
''' </summary>
<Serializable()> _
Public Class ShowContentTablePageQuery
	Inherits BaseShowContentTablePageQuery
	Implements System.Runtime.Serialization.ISerializable, BaseClasses.ISingleton
	
	''' <summary>
	''' The Singleton instance of this ShowContentTablePageQuery class.
	''' </summary>
	public Shared ReadOnly Instance As New ShowContentTablePageQuery()

	''' <summary>
	''' Serialize this singleton through its serialization helper.
	''' </summary>
	Protected Overridable Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' Deserialization produces the helper type instead of this class, so it never builds a
		' second instance of the singleton.
		info.SetType(GetType(ShowContentTablePageQuery_SerializationHelper))
	End Sub

	''' <summary>
	''' Construct this singleton instance.
	''' </summary>
	Private Sub New()
	End Sub

	''' <summary>
	''' This helper class ensures that the singleton instance is serialized and deserialized correctly.
	''' </summary>
	<Serializable()> _
	Private class ShowContentTablePageQuery_SerializationHelper
		Implements System.Runtime.Serialization.IObjectReference

		''' <summary>
		''' Deserialization calls this and hands back the existing shared Instance in place of the
		''' helper, so Instance stays the only object of this class.
		''' </summary>
		Public Function GetRealObject(context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
			Return ShowContentTablePageQuery.Instance
		End Function
	End Class

End Class

End Namespace
