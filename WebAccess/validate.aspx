<%@ Page Language="C#" AutoEventWireup="false" Inherits="validate" %>
<html>
<head runat="server">
<title id="lblTitle" runat="server">Email2DB Validate Message</title>
</head>
<body>
<form id="form1" runat="server">
<asp:Label ID="lblHeader" runat="server" />
<div id="ConfirmationDiv" runat="server"></div>
<div id="SurveyBox" runat="server">
  <div id="rowCustom" runat="server"><asp:Table ID="TableSurvey" runat="server" Visible="false" /></div>
</div>
<asp:Button ID="btnSubmit" runat="server" Visible="false" />
<asp:Button ID="btnReject" runat="server" Visible="false" CausesValidation="false" />
<asp:Label ID="lblError" runat="server" Visible="false" />
<asp:Label ID="lblDomain" runat="server" />
<asp:Label ID="lblPoweredBy" runat="server" />
<asp:HyperLink ID="HyperLinkEmail2DB" runat="server" Text="Email2DB" />
</form>
</body>
</html>
