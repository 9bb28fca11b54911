<%@ Page Inherits="CMSPro.UI.Pages.AddContentUnitDefinitionPage" %>
<%@ Register TagPrefix="CMSPro" TagName="Header" Src="../Shared/Header.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Menu" Src="../Shared/Menu.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="Footer" Src="../Shared/Footer.ascx" %>
<%@ Register TagPrefix="CMSPro" TagName="ThemeButton" Src="../Shared/ThemeButton.ascx" %>
<%@ Register TagPrefix="Ctl" Namespace="CMSPro.UI.Controls.AddContentUnitDefinitionPage" Assembly="App_Code" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Add Content Unit Definition - CMSPro</title></head>
<body id="Body1" runat="server">
<form id="Form1" runat="server">
  <asp:ScriptManager id="scriptManager1" runat="server" EnablePageMethods="true" />
  <CMSPro:Header id="PageHeader" runat="server" />
  <CMSPro:Menu id="MenuV" runat="server" />
  <Ctl:ContentUnitDefinitionRecordControl runat="server" id="ContentUnitDefinitionRecordControl">
    <h2><asp:Literal id="ContentUnitDefinitionTitle" runat="server" Text="Add Content Unit Definition" /></h2>
    <table class="recordPanel">
      <tr><th><asp:Literal id="ContentSectionLabel" runat="server" Text="Content Section" /></th>
          <td><asp:DropDownList id="ContentSection" runat="server" />
            <asp:RequiredFieldValidator id="ContentSectionRequired" runat="server" ControlToValidate="ContentSection" InitialValue="--PLEASE_SELECT--" Display="Dynamic" Text="*" ErrorMessage="Content Section is required." /></td></tr>
      <tr><th><asp:Literal id="ContentUnitDescriptionLabel" runat="server" Text="Description" /></th>
          <td><asp:TextBox id="ContentUnitDescription" runat="server" MaxLength="255" Columns="50" />
            <asp:RequiredFieldValidator id="ContentUnitDescriptionRequired" runat="server" ControlToValidate="ContentUnitDescription" Display="Dynamic" Text="*" ErrorMessage="Description is required." /></td></tr>
      <tr><th><asp:Literal id="ContentUnitTypeLabel" runat="server" Text="Content Unit Type" /></th>
          <td><asp:DropDownList id="ContentUnitType" runat="server" AutoPostBack="true" /></td></tr>
      <tr><th><asp:Literal id="IndexPageLocationLabel" runat="server" Text="Index Page" /></th>
          <td><asp:TextBox id="IndexPageLocation" runat="server" MaxLength="255" Columns="50" /></td></tr>
      <tr><th><asp:Literal id="OrderByLabel" runat="server" Text="Order By" /></th>
          <td><asp:DropDownList id="OrderBy" runat="server" /></td></tr>
      <tr><th><asp:Literal id="StoryPageLocationLabel" runat="server" Text="Story Page" /></th>
          <td><asp:TextBox id="StoryPageLocation" runat="server" MaxLength="255" Columns="50" /><asp:Literal id="storyPageExample" runat="server" /></td></tr>
    </table>
  </Ctl:ContentUnitDefinitionRecordControl>
  <Ctl:ContentUnitTableControl runat="server" id="ContentUnitTableControl">
    <h3>Content Units <asp:ImageButton id="ContentUnitAddButton" runat="server" CausesValidation="false" ImageUrl="../Shared/images/new.png" AlternateText="Add" ToolTip="Add two lines" /></h3>
    <table class="tablePanel">
      <tr><th></th><th>Label</th><th>Content Type</th><th>Line Order</th></tr>
      <asp:Repeater id="ContentUnitTableControlRepeater" runat="server"><ItemTemplate>
        <Ctl:ContentUnitTableControlRow runat="server" id="ContentUnitTableControlRow">
          <tr>
            <td><asp:ImageButton id="ContentUnitRowDeleteButton" runat="server" CausesValidation="false" ImageUrl="../Shared/images/delete.png" AlternateText="Delete" ToolTip="Delete this line" /></td>
            <td><asp:TextBox id="UnitLabel" runat="server" MaxLength="50" /></td>
            <td><asp:DropDownList id="ContentType1" runat="server" /></td>
            <td><asp:TextBox id="LineOrder" runat="server" Columns="4" /></td>
          </tr>
        </Ctl:ContentUnitTableControlRow>
      </ItemTemplate></asp:Repeater>
    </table>
  </Ctl:ContentUnitTableControl>
  <p>
    <CMSPro:ThemeButton id="SaveButton" runat="server" Text="Save" />
    <CMSPro:ThemeButton id="CancelButton" runat="server" Text="Cancel" />
  </p>
  <CMSPro:Footer id="PageFooter" runat="server" />
  <asp:ValidationSummary id="ValidationSummary1" runat="server" />
</form>
</body>
</html>
