<%@ Page Language="VB" AutoEventWireup="true" %>
<!DOCTYPE html>
<html>
<head><title>Error</title><link rel="stylesheet" href="/Includes/WELNONOFRW.css" /></head>
<body>
  <h3>The screen could not complete the request</h3>
  <p id="ErrMsg"><%= Server.HtmlEncode(CStr(Session("TTErrMsg"))) %></p>
  <p><a href="/UI_login.aspx">Back to the menu</a></p>
</body>
</html>
