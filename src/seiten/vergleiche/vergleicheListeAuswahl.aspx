<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.vergleichListeAuswahl" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<html><head><title>Profilvergleiche</title>
	</head>
<body class="vergleich">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtVergleich" />
<h1 id="Lan__ProfilvergleichWaehlen" runat="server">Gespeicherte Profilvergleiche anzeigen</h1>
<table class="auswahl">
<tr><td><a href="vergleicheListe.aspx?v=AFFmin"><span id="imgA_FFmin" runat="server"></span><br><span id="lblA_FFMin" runat="server"></span></a></td>
 <td><a href="vergleicheListe.aspx?v=AAFmin"><span id="imgAA_Fmin" runat="server"></span><br><span id="lblAA_Fmin" runat="server"></span></a></td></tr>
<tr><td><a href="vergleicheListe.aspx?v=AAAmax"><span id="imgA_AAMax" runat="server"></span><br><span id="lblA_AAMax" runat="server"></span></a></td>
 <td><a href="vergleicheListe.aspx?v=AAAmin"><span id="imgA_AAMin" runat="server"></span><br><span id="lblA_AAMin" runat="server"></span></a></td></tr>
<tr><td><a href="vergleicheListe.aspx?v=FFFmax"><span id="imgF_FFMax" runat="server"></span><br><span id="lblF_FFMax" runat="server"></span></a></td>
 <td><a href="vergleicheListe.aspx?v=FFFmin"><span id="imgF_FFMin" runat="server"></span><br><span id="lblF_FFMin" runat="server"></span></a></td></tr>
</table>
</form>
</body></html>
