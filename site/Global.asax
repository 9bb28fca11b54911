<%@ Application Inherits="CMSPro.Global" %>
