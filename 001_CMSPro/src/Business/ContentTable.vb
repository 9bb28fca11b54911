' Provides the one shared ContentTable object and keeps it single across .NET serialization.
' Serializing records only a helper type, and deserializing that helper returns the existing
' Instance, so no second table object is created.
Imports System
Imports System.Data.Common

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Security

Namespace Business

<System.Serializable()> Public Class ContentTable
    Inherits BaseContentTable
    Implements System.Runtime.Serialization.ISerializable, ISingleton

    Public Shared ReadOnly Instance As New ContentTable

#Region "Custom Serialization for the Singleton Instance Pattern"
	
	<System.Serializable()> Private Class ContentTable_SerializationHelper
		Implements System.Runtime.Serialization.IObjectReference
		
		''' <summary>
		''' Runs during deserialization and substitutes the live singleton for the helper.
		''' </summary>
		Public Function GetRealObject(ByVal context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
    		Return ContentTable.Instance
		End Function
	End Class
	
    Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' Writes only the helper type and no field data.
		info.SetType(GetType(ContentTable_SerializationHelper))
	End Sub
	
#End Region

    ''' <summary>
    ''' Being private, this constructor leaves the shared Instance as the only copy built outside
    ''' the class.
    ''' </summary>
    Private Sub New()
    End Sub

End Class 'ContentTable

End Namespace
