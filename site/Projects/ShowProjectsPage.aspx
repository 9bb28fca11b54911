<%@ Page Inherits="CMSPro.UI.Pages.ShowProjectsPage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Pagination" Src="../Shared/Pagination.ascx" %>
<%@ Register TagPrefix="BaseClasses" Namespace="BaseClasses.Web.UI.WebControls" Assembly="BaseClasses" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.ShowProjectsPage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Project - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <BaseClasses:ScrollCoordinates id="ScrollCoordinates" runat="server" />
  <BaseClasses:BasePageSettings id="PageSettings" runat="server" />
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:ProjectsRecordControl id="ProjectsRecordControl" runat="server">
    <h2><asp:Literal id="ProjectsTitle" runat="server" Text="Project" />
      <asp:ImageButton id="ProjectsDialogEditButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/edit.png" AlternateText="Edit" ToolTip="Edit the project" /></h2>
    <table class="record">
      <tr><td><asp:Literal id="ProjectNameLabel" runat="server" Text="Project Name" /></td><td><asp:Literal id="ProjectName" runat="server" /></td></tr>
      <tr><td><asp:Literal id="ProjectURLLabel" runat="server" Text="Project URL" /></td><td><asp:Literal id="ProjectURL" runat="server" /></td></tr>
    </table>
  </Ctl:ProjectsRecordControl>
  <Ctl:ContentSectionsTableControl id="ContentSectionsTableControl" runat="server">
    <h3><asp:Literal id="ContentSectionsTitle" runat="server" Text="Content Sections" /></h3>
    <p>Total: <asp:Label id="ContentSectionsTotalItems" runat="server" /></p>
    <table class="list">
      <tr>
        <th><asp:LinkButton id="SectionNameLabel1" runat="server" CausesValidation="false" Text="Section Name" ToolTip="Sort by section name" /></th>
        <th><asp:LinkButton id="ContentOwnerLabel1" runat="server" CausesValidation="false" Text="Content Owner" ToolTip="Sort by content owner" /></th>
      </tr>
      <asp:Repeater id="ContentSectionsTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:ContentSectionsTableControlRow id="ContentSectionsTableControlRow" runat="server">
      <tr>
        <td><asp:Literal id="SectionName" runat="server" /></td>
        <td><asp:LinkButton id="ContentOwner" runat="server" CausesValidation="false" ToolTip="Show the user" /></td>
      </tr>
        </Ctl:ContentSectionsTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
    <CMSPro:Pagination id="ContentSectionsPagination" runat="server" />
  </Ctl:ContentSectionsTableControl>
  <Ctl:UserRolesTableControl id="UserRolesTableControl" runat="server">
    <h3>User Roles</h3>
    <p>Total: <asp:Label id="UserRolesTotalItems" runat="server" /></p>
    <table class="list">
      <tr>
        <th><asp:LinkButton id="UserIDLabel1" runat="server" CausesValidation="false" Text="User" ToolTip="Sort by user" /></th>
        <th><asp:LinkButton id="RoleIDLabel1" runat="server" CausesValidation="false" Text="Role" ToolTip="Sort by role" /></th>
      </tr>
      <asp:Repeater id="UserRolesTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:UserRolesTableControlRow id="UserRolesTableControlRow" runat="server">
      <tr>
        <td><asp:LinkButton id="UserId1" runat="server" CausesValidation="false" ToolTip="Show the user" /></td>
        <td><asp:Literal id="RoleID" runat="server" /></td>
      </tr>
        </Ctl:UserRolesTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
    <CMSPro:Pagination id="UserRolesPagination" runat="server" />
  </Ctl:UserRolesTableControl>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
