Option Strict On
Option Explicit On


Namespace UI.Content.BaseSections.Content_Section_56_Template

	Partial Public Class ContentSectionControl

	End Class
End Namespace
