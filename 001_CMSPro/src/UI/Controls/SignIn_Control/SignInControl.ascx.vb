' Declares the sign-in control, which adds nothing to the inherited BaseSignInControl.
Namespace UI.Controls.SignIn_Control
Public Class SignInControl
    Inherits BaseSignInControl
End Class
End Namespace
