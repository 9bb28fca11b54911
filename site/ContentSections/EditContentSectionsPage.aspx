<%@ Page EnableEventValidation="false" Inherits="CMSPro.UI.Pages.EditContentSectionsPage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="ThemeButton" Src="../Shared/ThemeButton.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.EditContentSectionsPage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Edit Content Section - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:ContentSectionsRecordControl id="ContentSectionsRecordControl" runat="server">
    <h2><asp:Literal id="ContentSectionsTitle" runat="server" Text="Edit Content Section" /></h2>
    <table class="form">
      <tr>
        <td><asp:Literal id="ProjectIDLabel" runat="server" Text="Project" /></td>
        <td><asp:Literal id="ProjectID" runat="server" />
          <%-- The project of a section is not changed here. --%>
          <asp:ImageButton id="ProjectIDAddRecordLink" runat="server" Visible="false" CausesValidation="false" RedirectUrl="../Projects/AddProjectsPage.aspx" ImageUrl="~/Shared/images/new.png" AlternateText="+" /></td>
      </tr>
      <tr>
        <td><asp:Literal id="SectionNameLabel" runat="server" Text="Section Name" /></td>
        <td><asp:TextBox id="SectionName" runat="server" Columns="50" MaxLength="255" />
          <asp:RequiredFieldValidator id="SectionNameRequired" runat="server" ControlToValidate="SectionName" Display="Dynamic" Text="*" ErrorMessage="Section Name is required." /></td>
      </tr>
      <tr>
        <td><asp:Literal id="ContentOwnerLabel" runat="server" Text="Content Owner" /></td>
        <td><asp:DropDownList id="ContentOwner" runat="server" />
          <asp:ImageButton id="ContentOwnerAddRecordLink" runat="server" CausesValidation="false" RedirectUrl="../users/AddUsersPage.aspx" ImageUrl="~/Shared/images/new.png" AlternateText="+" ToolTip="Add a user" />
          <asp:RequiredFieldValidator id="ContentOwnerRequired" runat="server" ControlToValidate="ContentOwner" InitialValue="--PLEASE_SELECT--" Display="Dynamic" Text="*" ErrorMessage="Content Owner is required." /></td>
      </tr>
    </table>
  </Ctl:ContentSectionsRecordControl>
  <div class="buttons">
    <CMSPro:ThemeButton id="SaveButton" runat="server" Text="Save" />
    <CMSPro:ThemeButton id="CancelButton" runat="server" Text="Cancel" />
  </div>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
