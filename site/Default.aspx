<%@ Page %>
<!DOCTYPE html>
<html>
<head><meta http-equiv="refresh" content="0; url=Projects/ShowProjectsTablePage.aspx" /><title>CMSPro</title></head>
<body><a href="Projects/ShowProjectsTablePage.aspx">CMSPro</a></body>
</html>
