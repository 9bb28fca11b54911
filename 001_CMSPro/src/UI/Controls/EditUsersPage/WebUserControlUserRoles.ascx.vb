Imports System
Imports BaseClasses.Data
Imports BaseClasses.Web.UI.WebControls
Imports CMSPro.Business
Imports System.Web.UI
Imports System.Web.UI.WebControls 

Namespace UI.Controls.EditUsersPage

''' <summary>
''' Row of UserRolesTableControl. It adds nothing, so every row behaviour comes unchanged from
''' BaseUserRolesTableControlRow, and any override placed here changes every row.
''' </summary>
Public Class UserRolesTableControlRow
    Inherits BaseUserRolesTableControlRow
	
	' The BaseUserRolesTableControlRow implements code for a ROW within the
	' the UserRolesTableControl table.
	
	' This is the ideal place to add your code customizations. For example, you can override the LoadData, 
    ' SaveData, GetUIData, and Validate methods.
    
	
End Class

''' <summary>
''' Adds nothing, so loading, filtering and display are all inherited from
''' BaseUserRolesTableControl.
''' </summary>
Public Class UserRolesTableControl
    Inherits BaseUserRolesTableControl
	
	' The BaseUserRolesTableControl class implements the LoadData, CreateWhereClause
	' and other methods to load and display the data in a table control.
		
	' This is the ideal place to add your code customizations. You can override the LoadData and CreateWhereClause,
	' If you decide to, you can change the load behavior in the Page_Load event handler
	' of the webform that you placed this user control on.
End Class
End Namespace
