Namespace Business
''' <summary>
''' The ContentUnitRecord class is defined to provide a place for users to add field validation rules without
''' modifying the Base Record.
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> _ 
Public Class ContentUnitRecord
	Inherits BaseContentUnitRecord
	
	
End Class

End Namespace
