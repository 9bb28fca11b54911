' Exposes one shared UsersTable and keeps it single across serialization: the serialized data
' names a helper type whose deserialization returns the shared instance.
Namespace Business
<Serializable()> _
Public Class UsersTable
    Inherits BaseUsersTable
    Implements System.Runtime.Serialization.ISerializable, BaseClasses.ISingleton

    Public Shared ReadOnly Instance As New UsersTable()

#Region "Serialization Infrastructure"

	Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.SetType(GetType(UsersTable_SerializationHelper))
	End Sub

    ''' <summary>
    ''' Private, so outside code cannot create instances besides Instance.
    ''' </summary>
    Private Sub New()
    End Sub

    <Serializable()> _
    private class UsersTable_SerializationHelper
        Implements System.Runtime.Serialization.IObjectReference

        ''' <summary>
        ''' Returning the shared Instance makes every deserialized reference point to it.
        ''' </summary>
        Public Function GetRealObject(ByVal context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
			Return UsersTable.Instance
        End Function
    End Class

#End Region

End Class
End Namespace
