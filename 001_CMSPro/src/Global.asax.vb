''' <summary>
''' Application class; all behaviour is inherited from BaseClasses.Global.
''' </summary>
Public Class [Global]
	Inherits BaseClasses.[Global]
	Private components As System.ComponentModel.IContainer
	Public Sub New()
		MyBase.New()
		'This call is required by the Component Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
	End Sub
End Class
