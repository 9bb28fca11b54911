' Keeps one shared roles table object and makes serialization hand back that same object instead
' of building a new copy.
Namespace Business

#Region "RolesTable Class"

    <Serializable()> _
    Public Class RolesTable
        Inherits BaseRolesTable
        Implements System.Runtime.Serialization.ISerializable, BaseClasses.ISingleton
        Public Shared ReadOnly Instance As RolesTable = New RolesTable

        Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            ' Records only the helper type, not field data; on deserialization its GetRealObject
            ' returns Instance.
            info.SetType(GetType(RolesTable.RolesTable_SerializationHelper))
        End Sub ' GetObjectData

        ''' <summary>
        ''' Private, so outside code cannot build another; the base constructor runs Initialize to
        ''' load the table definition and adapter.
        ''' </summary>
        Private Sub New()
            MyBase.New
        End Sub

#Region "SerializationHelper"

    <Serializable()> _
    Private Class RolesTable_SerializationHelper
    Implements System.Runtime.Serialization.IObjectReference

    Public Function GetRealObject(ByVal context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
        Return RolesTable.Instance
  
    End Function
End Class


#End Region

    End Class

#End Region

End Namespace
