<%@ Page Inherits="CMSPro.UI.Pages.EditUsersPage" EnableEventValidation="false" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Pagination" Src="../Shared/Pagination.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="ThemeButton" Src="../Shared/ThemeButton.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.EditUsersPage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Edit User - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:UsersRecordControl runat="server" id="UsersRecordControl">
    <h1><asp:Literal id="UsersTitle" runat="server" Text="Edit User" /></h1>
    <table class="recordForm">
      <tr><th><asp:Literal id="usernameLabel" runat="server" Text="User Name" /></th>
          <td><asp:TextBox id="UserName1" runat="server" Columns="30" MaxLength="50" />
            <asp:RequiredFieldValidator id="UserName1RequiredFieldValidator" runat="server" ControlToValidate="UserName1" Display="Dynamic" Text="*" ErrorMessage="Please enter a user name." /></td></tr>
      <tr><th><asp:Literal id="passwordLabel" runat="server" Text="Password" /></th>
          <td><asp:TextBox id="password" runat="server" TextMode="Password" Columns="30" MaxLength="50" /> (leave blank to keep the password)</td></tr>
      <tr><th><asp:Literal id="emailLabel" runat="server" Text="Email" /></th>
          <td><asp:TextBox id="email" runat="server" Columns="40" MaxLength="255" /></td></tr>
      <tr><th><asp:Literal id="FirstNameLabel" runat="server" Text="First Name" /></th>
          <td><asp:TextBox id="FirstName" runat="server" Columns="30" MaxLength="50" />
            <asp:RequiredFieldValidator id="FirstNameRequiredFieldValidator" runat="server" ControlToValidate="FirstName" Display="Dynamic" Text="*" ErrorMessage="Please enter a first name." /></td></tr>
      <tr><th><asp:Literal id="LastNameLabel" runat="server" Text="Last Name" /></th>
          <td><asp:TextBox id="LastName" runat="server" Columns="30" MaxLength="50" />
            <asp:RequiredFieldValidator id="LastNameRequiredFieldValidator" runat="server" ControlToValidate="LastName" Display="Dynamic" Text="*" ErrorMessage="Please enter a last name." /></td></tr>
    </table>
  </Ctl:UsersRecordControl>
  <Ctl:UserRolesTableControl runat="server" id="UserRolesTableControl">
    <h2><asp:Literal id="UserRolesTitle" runat="server" Text="User Roles" />
      <asp:ImageButton id="UserRolesAddButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/new.png" AlternateText="Add role" ToolTip="Add a role row" /></h2>
    <table class="recordTable">
      <tr><th></th>
        <th><asp:LinkButton id="ProjectIDLabel1" runat="server" CausesValidation="false" Text="Project" /></th>
        <th><asp:LinkButton id="RoleIDLabel1" runat="server" CausesValidation="false" Text="Role" /></th></tr>
      <asp:Repeater id="UserRolesTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:UserRolesTableControlRow runat="server" id="UserRolesTableControlRow">
      <tr>
        <td><asp:ImageButton id="UserRolesRowDeleteButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/delete.png" AlternateText="Delete" ToolTip="Delete this role row" /></td>
        <td><asp:DropDownList id="ProjectID" runat="server" />
            <asp:ImageButton id="ProjectIDAddRecordLink" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/new.png" RedirectUrl="../Projects/AddProjectsPage.aspx" AlternateText="+" ToolTip="Add a project" />
            <asp:RequiredFieldValidator id="ProjectIDRequiredFieldValidator" runat="server" ControlToValidate="ProjectID" InitialValue="--PLEASE_SELECT--" Display="Dynamic" Text="*" ErrorMessage="Please select a project for each role row." /></td>
        <td><asp:DropDownList id="RoleID" runat="server" />
            <asp:RequiredFieldValidator id="RoleIDRequiredFieldValidator" runat="server" ControlToValidate="RoleID" InitialValue="--PLEASE_SELECT--" Display="Dynamic" Text="*" ErrorMessage="Please select a role for each role row." /></td>
      </tr>
        </Ctl:UserRolesTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
    <p><asp:Label id="UserRolesTotalItems" runat="server" /> roles</p>
    <CMSPro:Pagination id="UserRolesPagination" runat="server" />
  </Ctl:UserRolesTableControl>
  <p class="formButtons">
    <CMSPro:ThemeButton id="SaveButton" runat="server" Text="Save" />
    <CMSPro:ThemeButton id="CancelButton" runat="server" Text="Cancel" />
  </p>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
