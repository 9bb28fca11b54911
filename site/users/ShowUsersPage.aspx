<%@ Page Inherits="CMSPro.UI.Pages.ShowUsersPage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Pagination" Src="../Shared/Pagination.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.ShowUsersPage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>User - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:UsersRecordControl runat="server" id="UsersRecordControl">
    <h1><asp:Literal id="UsersTitle" runat="server" Text="User" />
      <asp:ImageButton id="UsersDialogEditButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/edit.png" AlternateText="Edit" ToolTip="Edit this user" /></h1>
    <table class="recordForm">
      <tr><th><asp:Literal id="usernameLabel" runat="server" Text="User Name" /></th><td><asp:Literal id="UserName1" runat="server" /></td></tr>
      <tr><th><asp:Literal id="emailLabel" runat="server" Text="Email" /></th><td><asp:Literal id="email" runat="server" /></td></tr>
      <tr><th><asp:Literal id="FirstNameLabel" runat="server" Text="First Name" /></th><td><asp:Literal id="FirstName" runat="server" /></td></tr>
      <tr><th><asp:Literal id="LastNameLabel" runat="server" Text="Last Name" /></th><td><asp:Literal id="LastName" runat="server" /></td></tr>
    </table>
  </Ctl:UsersRecordControl>
  <Ctl:UserRolesTableControl runat="server" id="UserRolesTableControl">
    <h2><asp:Literal id="UserRolesTitle" runat="server" Text="User Roles" /></h2>
    <table class="recordTable">
      <tr>
        <th><asp:LinkButton id="ProjectIDLabel1" runat="server" CausesValidation="false" Text="Project" /></th>
        <th><asp:LinkButton id="RoleIDLabel1" runat="server" CausesValidation="false" Text="Role" /></th>
      </tr>
      <asp:Repeater id="UserRolesTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:UserRolesTableControlRow runat="server" id="UserRolesTableControlRow">
      <tr>
        <td><asp:LinkButton id="ProjectID" runat="server" CausesValidation="false" /></td>
        <td><asp:Literal id="RoleID" runat="server" /></td>
      </tr>
        </Ctl:UserRolesTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
    <p><asp:Label id="UserRolesTotalItems" runat="server" /> roles</p>
    <CMSPro:Pagination id="UserRolesPagination" runat="server" />
  </Ctl:UserRolesTableControl>
  <Ctl:ContentSectionsTableControl runat="server" id="ContentSectionsTableControl">
    <h2><asp:Literal id="ContentSectionsTitle" runat="server" Text="Content Sections Owned" /></h2>
    <table class="recordTable">
      <tr>
        <th><asp:LinkButton id="ProjectIDLabel3" runat="server" CausesValidation="false" Text="Project" /></th>
        <th><asp:LinkButton id="SectionNameLabel1" runat="server" CausesValidation="false" Text="Section Name" /></th>
      </tr>
      <asp:Repeater id="ContentSectionsTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:ContentSectionsTableControlRow runat="server" id="ContentSectionsTableControlRow">
      <tr>
        <td><asp:LinkButton id="ProjectID1" runat="server" CausesValidation="false" /></td>
        <td><asp:Literal id="SectionName" runat="server" /></td>
      </tr>
        </Ctl:ContentSectionsTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
    <p><asp:Label id="ContentSectionsTotalItems" runat="server" /> sections</p>
    <CMSPro:Pagination id="ContentSectionsPagination" runat="server" />
  </Ctl:ContentSectionsTableControl>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
