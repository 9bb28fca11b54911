' Keeps a single shared ContentUnitTypesTable, even across serialization. GetObjectData writes
' only a helper type, not the object's state. On deserialization, the helper's GetRealObject hands
' back the existing Instance.
Imports System
Imports System.Data.Common

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Security

Namespace Business

<System.Serializable()> Public Class ContentUnitTypesTable
    Inherits BaseContentUnitTypesTable
    Implements System.Runtime.Serialization.ISerializable, ISingleton

    Public Shared ReadOnly Instance As New ContentUnitTypesTable

#Region "Custom Serialization for the Singleton Instance Pattern"

    <System.Serializable()> Private Class ContentUnitTypesTable_SerializationHelper
        Implements System.Runtime.Serialization.IObjectReference

        Public Function GetRealObject(ByVal context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
            Return ContentUnitTypesTable.Instance
        End Function
    End Class

    ''' <summary>
    ''' Only the helper type is recorded and no fields, so deserializing gives the live Instance
    ''' rather than a second copy.
    ''' </summary>
    Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.SetType(GetType(ContentUnitTypesTable_SerializationHelper))
    End Sub

#End Region

    ''' <summary>
    ''' Private, so Instance stays the only object of this class.
    ''' </summary>
    Private Sub New()
    End Sub

End Class 'ContentUnitTypesTable

End Namespace
