<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.anforderungMerkmale" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="bogen" Src="../allgemein/ucMerkmalBogen.ascx" %>
<%@ Register TagPrefix="uc" TagName="suchenAnf" Src="../suche/ucSuchenAnf.ascx" %>
<%@ Register TagPrefix="uc" TagName="suchenBeisp" Src="../suche/ucSuchenBeisp.ascx" %>
<%@ Register TagPrefix="uc" TagName="drucken" Src="../allgemein/ucDruckenAnf.ascx" %>
<%@ Register TagPrefix="uc" TagName="kontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Anforderungsprofil: Merkmale</title>
	</head>
<body class="anforderung">
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtAnforderung" />
<h1><asp:Label id="lblProfil" runat="server" /> <img id="imgMelbaLogo" runat="server" src="../../bilder/transp.gif" alt="MELBA" /></h1>
<uc:kontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Wählen Sie je Merkmal einen Wert. Die Nummern-Schaltflächen wechseln zwischen Haupt- und Detailbogen, + und - blenden Bemerkungen ein und aus, die Merkmalnamen öffnen die Definition.</p></asp:Panel>
<p><uc:suchenAnf id="SuchenAnf" runat="server" /><uc:suchenBeisp id="SuchenBeisp" runat="server" Visible="false" /></p>
<p><asp:Button id="btnProfilDaten" runat="server" Text="Profildaten" /> <asp:Button id="btnSpeichern" runat="server" Text="Speichern" /> <asp:Button id="btnLoeschen" runat="server" Text="Löschen" /> <asp:Button id="btnRechte" runat="server" Text="Rechte" Visible="false" /> <asp:Button id="btn_AnzeigeModus" runat="server" /> <uc:drucken id="ucDruckenAnf" runat="server" /> <asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
<p><asp:Label id="lblMeldung" runat="server" EnableViewState="false" /></p>
<asp:Panel id="pnlHauptBogen" runat="server">
<table>
<tr><td>Tätigkeit</td><td><asp:Label id="txtTaetigkeit" runat="server" /></td><td>Stand</td><td><asp:Label id="txtStand" runat="server" /></td></tr>
<tr><td>Abteilung</td><td><asp:Label id="txtFirmaAbteilung" runat="server" /></td><td>Bearbeiter</td><td><asp:Label id="txtBearbeiter" runat="server" /></td></tr>
<tr><td>Ansprechpartner</td><td><asp:Label id="txtAnsprechpartner" runat="server" /></td><td>Telefon</td><td><asp:Label id="txtTelefon" runat="server" /></td></tr>
<tr><td>Lizenz</td><td><asp:Label id="txtLizenzMELTENOR" runat="server" /></td></tr>
</table>
</asp:Panel>
<uc:bogen id="MerkmalBogen" runat="server" />
<p><asp:Button id="btnSpeichern_2" runat="server" Text="Speichern" /> <asp:Button id="btnLoeschen_2" runat="server" Text="Löschen" /> <asp:Button id="btnAbbrechen_2" runat="server" Text="Abbrechen" /></p>
</form>
</body></html>
