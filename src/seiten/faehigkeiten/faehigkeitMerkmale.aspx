<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.faehigkeiMerkmale" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucMerkmalBogen" Src="../allgemein/ucMerkmalBogen.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucDruckenFae" Src="../allgemein/ucDruckenFae.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Fähigkeitsprofil – Merkmale</title>
	</head>
<body class="faehigkeit">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtFaehigkeit" />
<h1><asp:Label id="Lan__FaehigkeitsprofilMerkmale" runat="server">Fähigkeitsprofil – Merkmale</asp:Label></h1>
<uc:ucKontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Wählen Sie je Merkmal einen Wert. Die Nummern-Schaltflächen wechseln zwischen Haupt- und Detailbogen, + und - blenden Bemerkungen ein und aus, die Merkmalnamen öffnen die Definition.</p></asp:Panel>
<img id="imgMelbaLogo" runat="server" src="../../bilder/transp.gif" alt="Melba-Anzeige" />
<asp:Panel id="pnlHauptBogen" runat="server">
<table class="formular">
<tr><td><asp:Label id="Lan__Klient" runat="server">Klient</asp:Label></td><td><asp:Label id="txtKlient" runat="server" /></td>
 <td><asp:Label id="Lan__Stand" runat="server">Stand</asp:Label></td><td><asp:Label id="txtStand" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Bearbeiter" runat="server">Bearbeiter</asp:Label></td><td><asp:Label id="txtBearbeiter" runat="server" /></td>
 <td><asp:Label id="Lan__LizenzMELTENOR" runat="server">Lizenz</asp:Label></td><td><asp:Label id="txtLizenzMELTENOR" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Hauptdiagnose" runat="server">Hauptdiagnose</asp:Label></td><td colspan="3"><asp:Label id="txtHauptdiagnose" runat="server" /></td></tr>
</table>
</asp:Panel>
<p><asp:Button id="btnProfilDaten" runat="server" Text="Profildaten" />
<asp:Button id="btnSpeichern" runat="server" Text="Speichern" />
<asp:Button id="btnLoeschen" runat="server" Text="Löschen" />
<asp:Button id="btnRechte" runat="server" Text="Rechte" />
<asp:Button id="btn_AnzeigeModus" runat="server" Text="Anzeigemodus" />
<asp:Button id="btnAbbrechen" runat="server" Text="Zurück" />
<uc:ucDruckenFae id="ucDruckenFae" runat="server" /></p>
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" />
<uc:ucMerkmalBogen id="MerkmalBogen" runat="server" />
<p><asp:Button id="btnSpeichern_2" runat="server" Text="Speichern" />
<asp:Button id="btnLoeschen_2" runat="server" Text="Löschen" />
<asp:Button id="btnAbbrechen_2" runat="server" Text="Zurück" /></p>
</form>
</body></html>
