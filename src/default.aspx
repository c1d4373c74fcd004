<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia._default" %>
<html><head><title>nornetia</title><meta http-equiv="refresh" content="0; url=seiten/service/login.aspx"></head>
<body><a href="seiten/service/login.aspx">Anmelden</a></body></html>
