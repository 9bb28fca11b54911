' Provides the one shared ShowContentUnitDefinitionTablePage1Query.
' BaseShowContentUnitDefinitionTablePage1Record reads its columns through this object via its
' TableUtils field. Serialization writes only a helper type whose GetRealObject returns Instance,
' so a deserialized reference resolves to the same object.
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
	''' The ShowContentUnitDefinitionTablePage1Query returns batch of rows in one call according to passed parameters.
	''' This procedure enhances performance, especially on large tables.
	''' </summary>
	<Serializable()> _
	Public Class ShowContentUnitDefinitionTablePage1Query
		Inherits BaseShowContentUnitDefinitionTablePage1Query
		Implements ISerializable, ISingleton
		
		#Region "Serialization"
		
		Protected Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
			info.SetType(GetType(ShowContentUnitDefinitionTablePage1Query.ShowContentUnitDefinitionTablePage1Query_SerializationHelper))
		End Sub
		
		<Serializable()> _
		Private Class ShowContentUnitDefinitionTablePage1Query_SerializationHelper
			Implements IObjectReference
			
			''' <summary>
			''' The formatter calls this after deserializing, and returning Instance swaps the
			''' helper for the existing singleton.
			''' </summary>
			Public Function GetRealObject(context As StreamingContext) As Object Implements IObjectReference.GetRealObject
				Return ShowContentUnitDefinitionTablePage1Query.Instance
			End Function
			
		End Class
		
		#End Region
		
		Private Sub New()
		End Sub
		
		''' <summary>
		''' Built once, on the type's first use, and the private constructor blocks any other
		''' instance.
		''' </summary>
		Public Shared ReadOnly Instance As ShowContentUnitDefinitionTablePage1Query = New ShowContentUnitDefinitionTablePage1Query
		
	End Class
	
End Namespace
