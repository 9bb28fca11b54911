<%@ Page Inherits="CMSPro.UI.Pages.ShowUserRolesPage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.ShowUserRolesPage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>User Role - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:UserRolesRecordControl id="UserRolesRecordControl" runat="server">
    <h1>
      <asp:Literal id="UserRolesTitle" runat="server" Text="User Role" />
      <asp:ImageButton id="UserRolesDialogEditButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/edit.png" AlternateText="Edit" ToolTip="Edit this user role" />
    </h1>
    <table class="record">
      <tr>
        <th><asp:Literal id="UserIDLabel" runat="server" Text="User" /></th>
        <td><asp:LinkButton id="UserId1" runat="server" CausesValidation="false" ToolTip="View this user" /></td>
      </tr>
      <tr>
        <th><asp:Literal id="RoleIDLabel" runat="server" Text="Role" /></th>
        <td><asp:Literal id="RoleID" runat="server" /></td>
      </tr>
      <tr>
        <th><asp:Literal id="ProjectIDLabel" runat="server" Text="Project" /></th>
        <td><asp:LinkButton id="ProjectID" runat="server" CausesValidation="false" ToolTip="View this project" /></td>
      </tr>
    </table>
  </Ctl:UserRolesRecordControl>
  <p><asp:HyperLink id="BackLink" runat="server" NavigateUrl="ShowUserRolesTablePage.aspx" Text="Back to the user roles" /></p>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
