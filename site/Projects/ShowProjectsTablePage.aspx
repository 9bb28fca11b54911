<%@ Page Inherits="CMSPro.UI.Pages.ShowProjectsTablePage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Pagination" Src="../Shared/Pagination.ascx" %>
<%@ Register TagPrefix="BaseClasses" Namespace="BaseClasses.Web.UI.WebControls" Assembly="BaseClasses" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.ShowProjectsTablePage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Projects - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <BaseClasses:ScrollCoordinates id="ScrollCoordinates" runat="server" />
  <BaseClasses:BasePageSettings id="PageSettings" runat="server" />
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:ProjectsTableControl id="ProjectsTableControl" runat="server">
    <h2><asp:Literal id="ProjectsTitle" runat="server" Text="Projects" /></h2>
    <p>
      <asp:ImageButton id="ProjectsNewButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/new.png" AlternateText="New" ToolTip="Add a project" />
      Total: <asp:Label id="ProjectsTotalItems" runat="server" />
    </p>
    <table class="list">
      <tr>
        <th></th>
        <th><asp:LinkButton id="ProjectNameLabel1" runat="server" CausesValidation="false" Text="Project Name" ToolTip="Sort by project name" /></th>
        <th><asp:LinkButton id="ProjectURLLabel" runat="server" CausesValidation="false" Text="Project URL" ToolTip="Sort by project URL" /></th>
      </tr>
      <asp:Repeater id="ProjectsTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:ProjectsTableControlRow id="ProjectsTableControlRow" runat="server">
      <tr>
        <td>
          <asp:ImageButton id="ProjectsRowViewButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/view.png" AlternateText="View" ToolTip="View the project" />
          <asp:ImageButton id="ProjectsRowEditButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/edit.png" AlternateText="Edit" ToolTip="Edit the project" />
          <asp:ImageButton id="ProjectsRowDeleteButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/delete.png" AlternateText="Delete" ToolTip="Delete the project" />
        </td>
        <td><asp:Literal id="ProjectName" runat="server" /></td>
        <td><asp:Literal id="ProjectURL" runat="server" /></td>
      </tr>
        </Ctl:ProjectsTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
    <CMSPro:Pagination id="ProjectsPagination" runat="server" />
  </Ctl:ProjectsTableControl>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
