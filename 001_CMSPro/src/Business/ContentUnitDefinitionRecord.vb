' Serializable record type whose only addition is a public constructor over its base class.
Namespace Business

<System.SerializableAttribute()> _
Public Class ContentUnitDefinitionRecord
	Inherits BaseContentUnitDefinitionRecord

	Public Sub New()
		MyBase.New()
	End Sub

End Class

End Namespace
