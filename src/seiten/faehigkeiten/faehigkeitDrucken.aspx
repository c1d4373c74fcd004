<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.faehigkeitDrucken" %>
<%@ Register TagPrefix="uc" TagName="ucMerkmalBogenPrint" Src="../allgemein/ucMerkmalBogenPrint.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucDruckFussZeile" Src="../allgemein/fusszeill.ascx" %>
<html><head><title>Fähigkeitsprofil drucken</title>
	</head>
<body class="faehigkeit">
<form id="Form1" method="post" runat="server">
<p class="knoepfe"><asp:Button id="btnAbbrechen" runat="server" Text="Zurück" /></p>
<asp:Panel id="pnlMelbaLogo" runat="server"><p>Melba-Anzeige</p></asp:Panel>
<h1><asp:Label id="Lan__DFaehigkeitsprofil" runat="server">Fähigkeitsprofil</asp:Label> – <asp:Label id="Lan__DDeckblatt" runat="server">Deckblatt</asp:Label></h1>
<table class="formular">
<tr><td><asp:Label id="Lan__DKlient" runat="server">Klient</asp:Label></td><td><asp:Label id="txtPKlientVollname" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DStand" runat="server">Stand</asp:Label></td><td><asp:Label id="txtStand" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DAuftraggeber" runat="server">Auftraggeber</asp:Label></td><td><asp:Label id="txtPAuftraggeber" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DKostentraeger" runat="server">Kostenträger</asp:Label></td><td><asp:Label id="txtPKostentraeger" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DICD_Diagnose" runat="server">ICD-Diagnose</asp:Label></td><td><asp:Label id="txtICD_Diagnose" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DHautpdiagnose" runat="server">Hauptdiagnose</asp:Label></td><td><asp:Label id="txtPHauptdiagnose" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DWeitereDiagnose" runat="server">Weitere Diagnosen</asp:Label></td><td><asp:Label id="txtPDiagnose" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DUntersuchungsgrund" runat="server">Untersuchungsgrund</asp:Label></td><td><asp:Label id="txtPUntersuchungsgrund" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DBemerkung" runat="server">Bemerkung</asp:Label></td><td><asp:Label id="txtPBemerkung" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DBemerkungDatenerhebung" runat="server">Bemerkung zur Datenerhebung</asp:Label></td><td><asp:Label id="txtPBemerkungDatenerhebung" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DLizenzMELTENOR" runat="server">Lizenz</asp:Label></td><td><asp:Label id="txtPLizenzMELTENOR" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DErstelltVon" runat="server">erstellt von</asp:Label></td><td><asp:Label id="txtPErstelltVon" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DErstelltAm" runat="server">erstellt am</asp:Label></td><td><asp:Label id="txtPErstelltAm" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DGeaendertvon" runat="server">geändert von</asp:Label></td><td><asp:Label id="txtPGeaendertVon" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__DGeaendertam" runat="server">geändert am</asp:Label></td><td><asp:Label id="txtPGeaendertAm" runat="server" /></td></tr>
</table>
<uc:ucDruckFussZeile id="ucDruckFussZeile" runat="server" />
<asp:Panel id="pnlHauptBogen" runat="server">
<asp:Panel id="pnlMelbaLogo1" runat="server"><p>Melba-Anzeige</p></asp:Panel>
<h2><asp:Label id="Lan__DFaehigkeitsprofil_1" runat="server">Fähigkeitsprofil</asp:Label> – <asp:Label id="Lan__DHauptmerkmale" runat="server">Hauptmerkmale</asp:Label></h2>
<p><asp:Label id="lblName_1" runat="server" /> <asp:Label id="txtKlientVollname_1" runat="server" />
<asp:Label id="Lan__DBearbeiter" runat="server">Bearbeiter</asp:Label> <asp:Label id="txtPBearbeiter" runat="server" />
</p>
<uc:ucMerkmalBogenPrint id="ucHauptBogen" runat="server" />
<uc:ucDruckFussZeile id="ucDruckFussZeile1" runat="server" />
</asp:Panel>
<asp:Panel id="pnlMeltenorBogens" runat="server">
<asp:Panel id="pnlBogen1" runat="server">
<h2><asp:Label id="Lan__DDetailAnalyseFaehigkeit" runat="server">Fähigkeitsprofil – Detailanalyse</asp:Label> (1)</h2>
<p><asp:Label id="lblName_2" runat="server" /> <asp:Label id="txtKlientVollname_2" runat="server" /></p>
<uc:ucMerkmalBogenPrint id="ucBogen1" runat="server" />
<uc:ucDruckFussZeile id="ucDruckFussZeile2" runat="server" />
</asp:Panel>
<asp:Panel id="pnlBogen2" runat="server">
<h2><asp:Label id="Lan__DDetailAnalyseFaehigkeit_1" runat="server">Fähigkeitsprofil – Detailanalyse</asp:Label> (2)</h2>
<p><asp:Label id="lblName_3" runat="server" /> <asp:Label id="txtKlientVollname_3" runat="server" /></p>
<uc:ucMerkmalBogenPrint id="ucBogen2" runat="server" />
<uc:ucDruckFussZeile id="ucDruckFussZeile3" runat="server" />
</asp:Panel>
<asp:Panel id="pnlBogen3" runat="server">
<h2><asp:Label id="Lan__DDetailAnalyseFaehigkeit_2" runat="server">Fähigkeitsprofil – Detailanalyse</asp:Label> (3)</h2>
<p><asp:Label id="lblName_4" runat="server" /> <asp:Label id="txtKlientVollname_4" runat="server" /></p>
<uc:ucMerkmalBogenPrint id="ucBogen3" runat="server" />
<uc:ucDruckFussZeile id="ucDruckFussZeile4" runat="server" />
</asp:Panel>
<asp:Panel id="pnlBogen4" runat="server">
<h2><asp:Label id="Lan__DDetailAnalyseFaehigkeit_3" runat="server">Fähigkeitsprofil – Detailanalyse</asp:Label> (4)</h2>
<p><asp:Label id="lblName_5" runat="server" /> <asp:Label id="txtKlientVollname_5" runat="server" /></p>
<uc:ucMerkmalBogenPrint id="ucBogen4" runat="server" />
<uc:ucDruckFussZeile id="ucDruckFussZeile5" runat="server" />
</asp:Panel>
<asp:Panel id="pnlBemerkungen" runat="server">
<h2><asp:Label id="Lan__DBemerkungen" runat="server">Bemerkungen</asp:Label></h2>
<p><asp:Label id="lblName_6" runat="server" /> <asp:Label id="txtKlientVollname_6" runat="server" /></p>
<asp:Table id="tBemerkungen" runat="server" CssClass="bemerkungen" />
</asp:Panel>
</asp:Panel>
<p class="knoepfe"><asp:Button id="btnAbbrechen_2" runat="server" Text="Zurück" /></p>
</form>
</body></html>
