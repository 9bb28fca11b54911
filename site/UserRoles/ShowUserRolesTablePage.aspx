<%@ Page Inherits="CMSPro.UI.Pages.ShowUserRolesTablePage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Pagination" Src="../Shared/Pagination.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.ShowUserRolesTablePage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>User Roles - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:UserRolesTableControl id="UserRolesTableControl" runat="server">
    <h1>User Roles</h1>
    <p>
      <asp:ImageButton id="UserRolesNewButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/new.png" AlternateText="New" ToolTip="Add a user role" />
      <CMSPro:Pagination id="UserRolesPagination" runat="server" />
    </p>
    <table class="list">
      <tr>
        <th></th>
        <th><asp:LinkButton id="UserIDLabel1" runat="server" CausesValidation="false" Text="User" ToolTip="Sort by user" /></th>
        <th><asp:LinkButton id="RoleIDLabel1" runat="server" CausesValidation="false" Text="Role" ToolTip="Sort by role" /></th>
        <th><asp:LinkButton id="ProjectIDLabel1" runat="server" CausesValidation="false" Text="Project" ToolTip="Sort by project" /></th>
      </tr>
      <asp:Repeater id="UserRolesTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:UserRolesTableControlRow id="UserRolesTableControlRow" runat="server">
          <tr>
            <td>
              <asp:ImageButton id="UserRolesRowViewButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/view.png" AlternateText="View" ToolTip="View this user role" />
              <asp:ImageButton id="UserRolesRowEditButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/edit.png" AlternateText="Edit" ToolTip="Edit this user role" />
              <asp:ImageButton id="UserRolesRowCopyButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/copy.png" AlternateText="Copy" ToolTip="Copy this user role" />
              <asp:ImageButton id="UserRolesRowDeleteButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/delete.png" AlternateText="Delete" ToolTip="Delete this user role" />
            </td>
            <td><asp:LinkButton id="UserId1" runat="server" CausesValidation="false" ToolTip="View this user" /></td>
            <td><asp:Literal id="RoleID" runat="server" /></td>
            <td><asp:LinkButton id="ProjectID" runat="server" CausesValidation="false" ToolTip="View this project" /></td>
          </tr>
        </Ctl:UserRolesTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
    <p><asp:Label id="UserRolesTotalItems" runat="server" /> user roles</p>
  </Ctl:UserRolesTableControl>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
