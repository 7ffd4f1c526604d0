<%@ Page Language="C#" AutoEventWireup="false" Inherits="viewmessage" %>
<html>
<head id="Head1" runat="server">
<title>Message</title>
<link id="cssLink" runat="server" rel="stylesheet" type="text/css" href="viewmessage.css" />
</head>
<body>
<form id="form1" runat="server">
<div id="custompane" runat="server"></div>
<div id="topPane" runat="server">
  <div id="subjectpane" runat="server">
    <asp:Image ID="imgImportance" runat="server" Visible="false" AlternateText="High importance" />
    <asp:Image ID="imgLowImportance" runat="server" Visible="false" AlternateText="Low importance" />
    <asp:Image ID="imgPrivate" runat="server" Visible="false" AlternateText="Private" />
    <asp:Label ID="lblSubject" runat="server" />
  </div>
  <div id="rwFrom" runat="server" visible="false">From: <asp:HyperLink ID="lnkFrom" runat="server" /></div>
  <div id="rwDate" runat="server" visible="false">Date: <asp:Label ID="lblMessageDate" runat="server" /></div>
  <div id="rwProcessedDate" runat="server" visible="false">Processed: <asp:Label ID="lblProcessedDate" runat="server" /></div>
  <div id="rwProcessedBy" runat="server" visible="false">Processed by: <asp:Label ID="lblProcessedBy" runat="server" /> <asp:Label ID="lblStatus" runat="server" /></div>
  <div id="rwTo" runat="server" visible="false">To: <span id="cellTo" runat="server"></span></div>
  <div id="rwCC" runat="server" visible="false">Cc: <span id="cellCC" runat="server"></span></div>
  <div id="rwBCC" runat="server" visible="false">Bcc: <span id="cellBCC" runat="server"></span></div>
  <div id="rwAtt" runat="server" visible="false"><asp:Table ID="TableAttachments" runat="server" /></div>
  <div id="rwErr" runat="server" visible="false"><asp:Label ID="lblError" runat="server" /></div>
</div>
<div id="headersDiv" runat="server"></div>
<iframe id="ContentFrame" runat="server" width="100%" height="400" frameborder="0"></iframe>
<asp:HyperLink ID="linkPoweredBy" runat="server" Text="Email2DB" />
</form>
</body>
</html>
