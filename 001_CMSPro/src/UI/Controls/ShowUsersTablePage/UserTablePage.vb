Imports CMSPro.Business
Imports CMSPro.UI
Imports System.Web.UI
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses.Utils

Namespace UI.Controls.ShowUsersTablePage

''' <summary>
''' Adds nothing to BaseUsersTableControlRow, so each Users row is loaded entirely by the base
''' class; custom per-row code belongs in this class.
''' </summary>
Public Class UsersTableControlRow
    Inherits BaseUsersTableControlRow

    ' The BaseUsersTableControlRow implements the LoadData and other population methods
    ' to load values from a single Users record into the webcontrols
    ' Typically, you will only need to add custom code here if you are adding
    ' method of your own.  
    ' The purpose of the BaseUsersTableControlRow is to insulate the UsersTableControlRow from
    ' updates to the database schema.
    ' Please write all custom code in the UsersTableControlRow class.

    
End Class

''' <summary>
''' Also adds nothing: BaseUsersTableControl does all loading and binding of the users table, and
''' custom table code belongs here.
''' </summary>
Public Class UsersTableControl
    inherits BaseUsersTableControl


    ' The BaseUsersTableControl class implements the LoadData, DataBind and other
    ' population methods to load values from a DataReader into the webcontrol
    ' It is usually not necessary to override these methods, but if you wish to do so, you should
    ' follow these patterns as it provides several benefits including (1) improved performance
    ' (2) the ability to detect concurrency update issues, and (3)..the ability for other 
    ' developers to extend the base functionality without breaking your code.
    ' An alternative approach would be to perform any additional population
    ' at the page level or from with the DataSource control's "selected" event.
    
End Class

End Namespace
