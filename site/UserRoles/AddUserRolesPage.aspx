<%@ Page Inherits="CMSPro.UI.Pages.AddUserRolesPage" EnableEventValidation="false" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="ThemeButton" Src="../Shared/ThemeButton.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.AddUserRolesPage" Assembly="App_Code" %>
<%-- Event validation is off: the "+" popups put the new user or project into the lists in the browser. --%>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Add User Role - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:UserRolesRecordControl id="UserRolesRecordControl" runat="server">
    <h1><asp:Literal id="UserRolesTitle" runat="server" Text="Add User Role" /></h1>
    <table class="record">
      <tr>
        <th><asp:Literal id="UserIDLabel" runat="server" Text="User" /></th>
        <td>
          <asp:DropDownList id="UserId1" runat="server" />
          <asp:ImageButton id="UserId1AddRecordLink" runat="server" CausesValidation="false" RedirectUrl="../users/AddUsersPage.aspx" ImageUrl="~/Shared/images/new.png" AlternateText="+" ToolTip="Add a user" />
          <asp:RequiredFieldValidator id="UserId1RequiredFieldValidator" runat="server" ControlToValidate="UserId1" InitialValue="--PLEASE_SELECT--" Display="Dynamic" Text="*" ErrorMessage="Please select a user." />
        </td>
      </tr>
      <tr>
        <th><asp:Literal id="RoleIDLabel" runat="server" Text="Role" /></th>
        <td>
          <asp:DropDownList id="RoleID" runat="server" />
          <asp:RequiredFieldValidator id="RoleIDRequiredFieldValidator" runat="server" ControlToValidate="RoleID" InitialValue="--PLEASE_SELECT--" Display="Dynamic" Text="*" ErrorMessage="Please select a role." />
        </td>
      </tr>
      <tr>
        <th><asp:Literal id="ProjectIDLabel" runat="server" Text="Project" /></th>
        <td>
          <asp:DropDownList id="ProjectID" runat="server" />
          <asp:ImageButton id="ProjectIDAddRecordLink" runat="server" CausesValidation="false" RedirectUrl="../Projects/AddProjectsPage.aspx" ImageUrl="~/Shared/images/new.png" AlternateText="+" ToolTip="Add a project" />
          <asp:RequiredFieldValidator id="ProjectIDRequiredFieldValidator" runat="server" ControlToValidate="ProjectID" InitialValue="--PLEASE_SELECT--" Display="Dynamic" Text="*" ErrorMessage="Please select a project." />
        </td>
      </tr>
    </table>
  </Ctl:UserRolesRecordControl>
  <p>
    <CMSPro:ThemeButton id="SaveButton" runat="server" Text="Save" />
    <CMSPro:ThemeButton id="CancelButton" runat="server" Text="Cancel" />
  </p>
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
  <CMSPro:Footer id="PageFooter" runat="server" />
</form>
</body>
</html>
