#Region "Imports statements"

Option Strict On
Option Explicit On

Imports BaseClasses.Data
Imports BaseClasses
Imports System.Data.SqlClient
Imports BaseClasses.Data.SqlProvider


#End Region

Namespace Business

#Region "ContentListQuery Class"

    '''<summary>
    ''' ContentListQuery is an ISingleton for the ContentListQuery query.
    '''</summary>
    <Serializable()> _
    Public Class ContentListQuery
        Inherits BaseContentListQuery
        Implements System.Runtime.Serialization.ISerializable, ISingleton

#Region "ISingleton Implementation"

        ''' <summary>
        ''' Private so that Instance, created once when the class loads, is the only object of this
        ''' type.
        ''' </summary>
        Private Sub New()
            'made private to force use as a ISingleton
        End Sub

        '''<summary>
        ''' The Instance of the ContentListQuery.
        '''</summary>
        Public Shared ReadOnly Instance As New ContentListQuery

#End Region

#Region "ISerializable Implementation"

        '''<summary>
        ''' Special method, called when the object is being serialized. 
        ''' Used to substitute the ContentListQuery_SerializationHelper.
        ''' This insures that it will always be in sync with any changes to the ContentListQuery class
        '''</summary>
        Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

            ' Writing this helper type instead of ContentListQuery means no field data goes into
            ' the stream. On deserialization the helper hands back the existing Instance, so no
            ' second copy is ever built.
            info.SetType(GetType(ContentListQuery_SerializationHelper))

        End Sub


        ''' <summary>
        '''  A class which is used to substitute a ContentListQuery instance when deserialized 
        ''' </summary>
        <Serializable()> _
        Private Class ContentListQuery_SerializationHelper
            Implements System.Runtime.Serialization.IObjectReference

            '''<summary>
            ''' This method returns the Singleton instance of the ContentListQuery class.
            '''</summary>
            Public Function GetRealObject(ByVal context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
                ' This returns the current process's shared Instance and ignores the serialized
                ' data, so deserialized references compare equal to Instance.
                Return ContentListQuery.Instance
            End Function

        End Class

#End Region

    End Class

#End Region

End Namespace
