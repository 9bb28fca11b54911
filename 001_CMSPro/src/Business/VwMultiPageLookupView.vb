Imports System

Namespace Business


''' <summary>
''' The VwMultiPageLookupView class provides the UI developer basic data retrieval
''' and manipulation operations. Methods and property accessors have been 
''' provided to obtain the UI developed most used fields. For additional
''' record fields, please use the Field property or one of the other
''' collection properties in the record instance object in order to access
''' all the other fields of the underlying table/view.
''' 
''' </summary>
''' <remarks>
''' User's may subclass this class and add additional functionality (i.e. more methods
''' and properties). By default instances of VwMultiPageLookupRecord will be created. In
''' order to have Iron Speed Designer generate instances of your subclass be sure
''' the subclass is named VwMultiPageLookupRecord and is in the same namespace as VwMultiPageLookupView.
''' </remarks>
''' <seealso cref="VwMultiPageLookupRecord" />
''' 
''' 
<SerializableAttribute()> _
Public Class VwMultiPageLookupView
    Inherits BaseVwMultiPageLookupView
    Implements System.Runtime.Serialization.ISerializable, BaseClasses.ISingleton

    ' Our singleton object
    Public Shared ReadOnly Instance As New VwMultiPageLookupView()

#Region "constructor"

    ' Constructor is private so only a single instance can ever be created
    Private Sub New()
        MyBase.New()
    End Sub

    Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Writes only the helper type and carries no state, since the singleton is found again on
        ' the reading side.
        info.SetType(GetType(VwMultiPageLookupView_SerializationHelper))
        ' No other values need to be added
    End Sub
    <SerializableAttribute()> _
    Private Class VwMultiPageLookupView_SerializationHelper
        Implements System.Runtime.Serialization.IObjectReference

        ''' <summary>
        ''' On deserialization the helper resolves to the existing Instance, so a deserialized
        ''' reference never creates a second copy.
        ''' </summary>
        Public Function GetRealObject(ByVal context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
            Return Instance
        End Function
    End Class

#End Region

End Class

End Namespace
