<%@ Page Inherits="CMSPro.UI.Pages.ShowContentSectionsPage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Pagination" Src="../Shared/Pagination.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.ShowContentSectionsPage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Content Section - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:ContentSectionsRecordControl id="ContentSectionsRecordControl" runat="server">
    <h2><asp:Literal id="ContentSectionsTitle" runat="server" Text="Content Section" />
      <asp:ImageButton id="ContentSectionsDialogEditButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/edit.png" AlternateText="Edit" ToolTip="Edit this section" /></h2>
    <table class="form">
      <tr>
        <td><asp:Literal id="SectionNameLabel" runat="server" Text="Section Name" /></td>
        <td><asp:Literal id="SectionName" runat="server" /></td>
      </tr>
      <tr>
        <td><asp:Literal id="ProjectIDLabel" runat="server" Text="Project" /></td>
        <td><asp:LinkButton id="ProjectID" runat="server" CausesValidation="false" /></td>
      </tr>
      <tr>
        <td><asp:Literal id="ContentOwnerLabel" runat="server" Text="Content Owner" /></td>
        <td><asp:LinkButton id="ContentOwner" runat="server" CausesValidation="false" /></td>
      </tr>
    </table>
  </Ctl:ContentSectionsRecordControl>
  <Ctl:ContentUnitDefinitionTableControl id="ContentUnitDefinitionTableControl" runat="server">
    <h3><asp:Literal id="ContentUnitDefinitionTitle" runat="server" Text="Content Unit Definitions" /></h3>
    <div class="toolbar">
      <asp:Label id="ContentUnitDefinitionTotalItems" runat="server" /> definitions
      <CMSPro:Pagination id="ContentUnitDefinitionPagination" runat="server" />
    </div>
    <table class="grid">
      <tr>
        <th></th>
        <th><asp:LinkButton id="ContentUnitDescriptionLabel" runat="server" CausesValidation="false" Text="Content Unit Description" /></th>
      </tr>
      <asp:Repeater id="ContentUnitDefinitionTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:ContentUnitDefinitionTableControlRow id="ContentUnitDefinitionTableControlRow" runat="server">
      <tr>
        <td><asp:ImageButton id="ContentUnitDefinitionRowEditButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/edit.png" AlternateText="Edit content" ToolTip="Edit the content of this unit" /></td>
        <td><asp:Literal id="ContentUnitDescription" runat="server" /></td>
      </tr>
        </Ctl:ContentUnitDefinitionTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
  </Ctl:ContentUnitDefinitionTableControl>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
