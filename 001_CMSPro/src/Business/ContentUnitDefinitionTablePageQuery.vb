' Serializable singleton page query: the private constructor leaves Instance as the only object.
' Serialization writes just a helper type, and deserializing that helper hands back Instance, so a
' round trip yields the same object.
#Region "Imports statements"

Imports System
Imports System.Security.Permissions
Imports System.Runtime.Serialization

Imports BaseClasses
Imports System.Data.SqlClient
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Imports CMSPro.Data
Imports CMSPro.Business

#End Region

Namespace Business
	
	''' <summary>
	''' The ContentUnitDefinitionTablePageQuery returns batch of rows in one call according to passed parameters.
	''' This procedure enhances performance, especially on large tables.
	''' </summary>
	<Serializable()> _
	Public Class ContentUnitDefinitionTablePageQuery
		Inherits BaseContentUnitDefinitionTablePageQuery
		Implements ISerializable, ISingleton
		
		#Region "Serialization"
		
		''' <summary>
		''' SetType records the helper type in place of this class, so no field data is written.
		''' </summary>
		Protected Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
			info.SetType(GetType(ContentUnitDefinitionTablePageQuery.ContentUnitDefinitionTablePageQuery_SerializationHelper))
		End Sub
		
		<Serializable()> _
		Private Class ContentUnitDefinitionTablePageQuery_SerializationHelper
			Implements IObjectReference
			
			''' <summary>
			''' The formatter calls this after deserializing and uses the result in place of the
			''' helper.
			''' </summary>
			Public Function GetRealObject(context As StreamingContext) As Object Implements IObjectReference.GetRealObject
				Return ContentUnitDefinitionTablePageQuery.Instance
			End Function
			
		End Class
		
		#End Region
		
		Private Sub New()
		End Sub
		
		Public Shared ReadOnly Instance As ContentUnitDefinitionTablePageQuery = New ContentUnitDefinitionTablePageQuery
		
	End Class
	
End Namespace
