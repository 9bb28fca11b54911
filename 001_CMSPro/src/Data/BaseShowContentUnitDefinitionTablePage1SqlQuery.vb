' Adapter subclass whose two constructors just pass through to DynamicSQLServerAdapter, optionally
' with a connection name.
Namespace Data
Public  Class BaseShowContentUnitDefinitionTablePage1SqlQuery
	Inherits BaseClasses.Data.SqlProvider.DynamicSQLServerAdapter
	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal connectionName As String)
		MyBase.New(connectionName)
	End Sub

End Class
End Namespace
