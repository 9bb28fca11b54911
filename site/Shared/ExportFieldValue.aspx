<%@ Page Inherits="CMSPro.UI.Pages.ExportFieldValue" AutoEventWireup="false" %>
