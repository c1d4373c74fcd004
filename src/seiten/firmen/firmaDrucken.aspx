<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.firmaDrucken" %>
<html><head><title>Firma</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<p><asp:Button id="btnAbbrechen" runat="server" Text="Zurück" /></p>
<h1>Firma</h1>
<table>
<tr><td>Firma/Abteilung</td><td><asp:Label id="txtPFirmaAbteilung" runat="server"></asp:Label></td></tr>
<tr><td>Stand</td><td><asp:Label id="txtStand" runat="server"></asp:Label></td></tr>
<tr><td>Branche</td><td><asp:Label id="txtPBranche" runat="server"></asp:Label></td></tr>
<tr><td>Branche (Detail)</td><td><asp:Label id="txtPBrancheDetail" runat="server"></asp:Label></td></tr>
<tr><td>Betriebsgröße</td><td><asp:Label id="txtBetriebsgroesse" runat="server"></asp:Label></td></tr>
<tr><td>Straße</td><td><asp:Label id="txtPStrasse" runat="server"></asp:Label></td></tr>
<tr><td>Land</td><td><asp:Label id="txtPNPLZ" runat="server"></asp:Label></td></tr>
<tr><td>PLZ</td><td><asp:Label id="txtPPLZ" runat="server"></asp:Label></td></tr>
<tr><td>Ort</td><td><asp:Label id="txtPOrt" runat="server"></asp:Label></td></tr>
<tr><td>Telefon</td><td><asp:Label id="txtPTelefon" runat="server"></asp:Label></td></tr>
<tr><td>Bemerkung</td><td><asp:Label id="txtPBemerkung" runat="server"></asp:Label></td></tr>
<tr><td>Anforderungsprofile</td><td><asp:Label id="txtPAnzAnforderungen" runat="server"></asp:Label></td></tr>
<tr><td>Erstellt von</td><td><asp:Label id="txtPErstelltVon" runat="server"></asp:Label></td></tr>
<tr><td>Erstellt am</td><td><asp:Label id="txtPErstelltAm" runat="server"></asp:Label></td></tr>
<tr><td>Geändert von</td><td><asp:Label id="txtPGeaendertVon" runat="server"></asp:Label></td></tr>
<tr><td>Geändert am</td><td><asp:Label id="txtPGeaendertAm" runat="server"></asp:Label></td></tr>
<tr><td>Lizenz</td><td><asp:Label id="txtPLizenzMELTENOR" runat="server"></asp:Label></td></tr>
</table>
<p><asp:Button id="btnAbbrechen_2" runat="server" Text="Zurück" /></p>
</form>
</body></html>
