<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.vergleichAuswahl" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="kontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Profilvergleich durchführen</title>
	</head>
<body class="vergleich">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtVergleich" />
<h1 id="Lan__ProfilvergleichDurchfuehren" runat="server">Profilvergleich durchführen</h1>
<uc:kontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Wählen Sie die Art des Vergleichs. Danach wählen Sie das Profil der linken Seite und die Profile der rechten Seite.</p></asp:Panel>
<table class="auswahl">
<tr><td><a href="vergleichAuswahl.aspx?v=AFFmin"><span id="imgA_FFMin" runat="server"></span><br><span id="lblA_FFMin" runat="server"></span></a></td>
 <td><a href="vergleichAuswahl.aspx?v=AAFmin"><span id="imgAA_Fmin" runat="server"></span><br><span id="lblAA_Fmin" runat="server"></span></a></td></tr>
<tr><td><a href="vergleichAuswahl.aspx?v=AAAmax"><span id="imgA_AAMax" runat="server"></span><br><span id="lblA_AAMax" runat="server"></span></a></td>
 <td><a href="vergleichAuswahl.aspx?v=AAAmin"><span id="imgA_AAMin" runat="server"></span><br><span id="lblA_AAMin" runat="server"></span></a></td></tr>
<tr><td><a href="vergleichAuswahl.aspx?v=FFFmax"><span id="imgF_FFMax" runat="server"></span><br><span id="lblF_FFMax" runat="server"></span></a></td>
 <td><a href="vergleichAuswahl.aspx?v=FFFmin"><span id="imgF_FFMin" runat="server"></span><br><span id="lblF_FFMin" runat="server"></span></a></td></tr>
</table>
</form>
</body></html>
