<%@ Page Language="C#" AutoEventWireup="false" Inherits="upload" %>
<html>
<head><title>Upload</title></head>
<body>
<div id="divContent" runat="server"></div>
</body>
</html>
