<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.abmelden" %>
<html><head><title>Abmelden</title>

</head>
<body><form id="Form1" method="post" runat="server"></form></body></html>
