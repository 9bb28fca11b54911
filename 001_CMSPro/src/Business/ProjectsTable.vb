' Makes ProjectsTable a single shared object. Only Instance can be built, through the private
' constructor. GetObjectData swaps in a helper whose GetRealObject returns Instance, so
' serialization round trips resolve to that same object rather than a new table.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports BaseClasses

Namespace Business
	<Serializable()> _
	Public Class ProjectsTable
		Inherits BaseProjectsTable
		Implements ISerializable, ISingleton
		Public Shared ReadOnly Instance As New ProjectsTable()
		
		Protected Overridable Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
			info.SetType(GetType(ProjectsTable_SerializationHelper))
		End Sub	

        <Serializable()> _
		Private Class ProjectsTable_SerializationHelper
			Implements IObjectReference
			Public Function GetRealObject(ByVal context As StreamingContext) As Object Implements IObjectReference.GetRealObject
				Return ProjectsTable.Instance
			End Function
		End Class	

		Private Sub New()
			MyBase.New()
		End Sub
	End Class
End Namespace
