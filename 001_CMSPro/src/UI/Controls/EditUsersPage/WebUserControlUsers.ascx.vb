Imports System
Imports BaseClasses.Data
Imports BaseClasses.Web.UI.WebControls
Imports CMSPro.Business
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace UI.Controls.EditUsersPage

''' <summary>
''' Adds nothing, so loading, saving and validation of the user record all come from
''' BaseUsersRecordControl.
''' </summary>
Public Class UsersRecordControl
    Inherits BaseUsersRecordControl
	
	' The BaseUsersRecordControl implements the LoadData and other
	' methods to load and display the data in a record control.

	' This is the ideal place to add your code customizations. For example, you can override the LoadData, 
	' CreateWhereClause, SaveData, GetUIData, and Validate methods.
	
End Class
End Namespace
