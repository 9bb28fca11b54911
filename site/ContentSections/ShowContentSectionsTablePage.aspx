<%@ Page Inherits="CMSPro.UI.Pages.ShowContentSectionsTablePage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Pagination" Src="../Shared/Pagination.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="ThemeButton" Src="../Shared/ThemeButton.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.ShowContentSectionsTablePage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Content Sections - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:ContentSectionsTableControl id="ContentSectionsTableControl" runat="server">
    <h2><asp:Literal id="ContentSectionsTitle" runat="server" Text="Content Sections" /></h2>
    <div class="search">
      <asp:TextBox id="ContentSectionsSearchArea" runat="server" Columns="40" />
      <CMSPro:ThemeButton id="ContentSectionsSearchButton" runat="server" Text="Search" />
    </div>
    <div class="toolbar">
      <asp:ImageButton id="ContentSectionsNewButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/new.png" AlternateText="New" ToolTip="Add a content section" />
      <asp:Label id="ContentSectionsTotalItems" runat="server" /> sections
      <CMSPro:Pagination id="ContentSectionsPagination" runat="server" />
    </div>
    <table class="grid">
      <tr>
        <th></th>
        <th><asp:LinkButton id="SectionNameLabel" runat="server" CausesValidation="false" Text="Section Name" /></th>
        <th><asp:LinkButton id="ContentOwnerLabel1" runat="server" CausesValidation="false" Text="Content Owner" /></th>
      </tr>
      <asp:Repeater id="ContentSectionsTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:ContentSectionsTableControlRow id="ContentSectionsTableControlRow" runat="server">
      <tr>
        <td>
          <asp:ImageButton id="ContentSectionsRowViewButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/view.png" AlternateText="View" ToolTip="View this section" />
          <asp:ImageButton id="ContentSectionsRowEditButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/edit.png" AlternateText="Edit" ToolTip="Edit this section" />
          <asp:ImageButton id="ContentSectionsRowDeleteButton" runat="server" CausesValidation="false" ImageUrl="~/Shared/images/delete.png" AlternateText="Delete" ToolTip="Delete this section" />
        </td>
        <td><asp:Literal id="SectionName" runat="server" /></td>
        <td><asp:LinkButton id="ContentOwner" runat="server" CausesValidation="false" /></td>
      </tr>
        </Ctl:ContentSectionsTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
  </Ctl:ContentSectionsTableControl>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
