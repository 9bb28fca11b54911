Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Namespace Business

	''' <summary>
	''' The ContentOrderTable object represents the <b>Content Order</b> table
	''' in the database and provides methods to query and update the records in the database.
	''' </summary>
<Serializable()> _
Public Class ContentOrderTable
	Inherits BaseContentOrderTable
	Implements System.Runtime.Serialization.ISerializable, BaseClasses.ISingleton

	''' <summary>
	''' This read-only property returns the single instance (Singleton) of the ContentOrderTable class.
	''' </summary>
	Public Shared ReadOnly Instance As ContentOrderTable = New ContentOrderTable()


	''' <summary>
	''' Writes only the helper type and no data, so deserializing produces the helper instead of a
	''' copy.
	''' </summary>
	Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			info.SetType(GetType(ContentOrderTable_SerializationHelper))
	End Sub
		Private Sub ISerializable_GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            Call GetObjectData(info, context)
        End Sub
	
	''' <summary>
	''' Private, so Instance is the only object made outside this class.
	''' </summary>
	Private Sub New()
	End Sub

<Serializable()>Private Class ContentOrderTable_SerializationHelper
        Implements System.Runtime.Serialization.IObjectReference

        ''' <summary>
        ''' Resolves every deserialized reference to the shared Instance, so the singleton stays
        ''' single.
        ''' </summary>
        Public Function GetRealObject(context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
            Return ContentOrderTable.Instance
        End Function
    End Class

End Class

End Namespace
