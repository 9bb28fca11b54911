<%@ Page Inherits="CMSPro.UI.Pages.EditProjectsPage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="ThemeButton" Src="../Shared/ThemeButton.ascx" %>
<%@ Register TagPrefix="BaseClasses" Namespace="BaseClasses.Web.UI.WebControls" Assembly="BaseClasses" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.EditProjectsPage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Edit Project - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <BaseClasses:ScrollCoordinates id="ScrollCoordinates" runat="server" />
  <BaseClasses:BasePageSettings id="PageSettings" runat="server" />
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:ProjectsRecordControl id="ProjectsRecordControl" runat="server">
    <h2><asp:Literal id="ProjectsTitle" runat="server" Text="Edit Project" /></h2>
    <table class="record">
      <tr>
        <td><asp:Literal id="ProjectNameLabel" runat="server" Text="Project Name" /></td>
        <td><asp:TextBox id="ProjectName" runat="server" MaxLength="50" Columns="50" />
          <asp:RequiredFieldValidator id="ProjectNameRequired" runat="server" ControlToValidate="ProjectName" Display="Dynamic" Text="*" ErrorMessage="Project Name is required." /></td>
      </tr>
      <tr>
        <td><asp:Literal id="ProjectURLLabel" runat="server" Text="Project URL" /></td>
        <td><asp:TextBox id="ProjectURL" runat="server" MaxLength="255" Columns="60" />
          <asp:RequiredFieldValidator id="ProjectURLRequired" runat="server" ControlToValidate="ProjectURL" Display="Dynamic" Text="*" ErrorMessage="Project URL is required." /></td>
      </tr>
    </table>
  </Ctl:ProjectsRecordControl>
  <p>
    <CMSPro:ThemeButton id="SaveButton" runat="server" Text="Save" />
    <CMSPro:ThemeButton id="CancelButton" runat="server" Text="Cancel" />
  </p>
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
  <CMSPro:Footer id="PageFooter" runat="server" />
</form>
</body>
</html>
