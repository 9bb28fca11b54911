Option Strict On
Option Explicit On


Namespace UI.Content.BaseSections.TemplateSection

	Partial Public Class ContentSectionControl

	End Class
End Namespace
