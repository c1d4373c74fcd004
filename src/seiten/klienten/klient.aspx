<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.klient" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="optFrauHerr" Src="../allgemein/optFrauHerr.ascx" %>
<%@ Register TagPrefix="uc" TagName="drpStatus" Src="../allgemein/drpStatus.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucDruckenKlient" Src="../allgemein/ucDruckenKlient.ascx" %>
<%@ Register TagPrefix="uc" TagName="ucKontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Klient</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtFaehigkeit" />
<h1><asp:Label id="Lan__Klient" runat="server">Klient</asp:Label></h1>
<uc:ucKontextHilfe id="ucKontextHilfe" runat="server" />
<asp:Panel id="kontextHilfe" runat="server"><p>Pflichtfelder sind Zuname, Vorname, Geburtsdatum, Stand, Straße, PLZ und Ort. Der Grad der Behinderung ist eine Zahl von 0 bis 100.</p></asp:Panel>
<p><asp:Button id="btnRechte" runat="server" Text="Rechte" /> <asp:Button id="btnNeueFaehigkeit" runat="server" Text="Neues Fähigkeitsprofil" /> <asp:Button id="btnListeFaehigkeiten" runat="server" Text="Fähigkeitsprofile" /> <uc:ucDruckenKlient id="DruckenKlient" runat="server" /></p>
<p><asp:Button id="btnSpeichern" runat="server" Text="Speichern" /> <asp:Button id="btnLoeschen" runat="server" Text="Löschen" /> <asp:Button id="btnAbbrechen" runat="server" Text="Abbrechen" /></p>
<p><asp:Label id="lblMeldung" runat="server"></asp:Label></p>
<p><asp:Label id="Lan__Hinweis" runat="server">Felder mit * müssen ausgefüllt werden.</asp:Label></p>
<table>
<tr><td><asp:Label id="Lan__Anrede" runat="server">Anrede</asp:Label></td><td><uc:optFrauHerr id="meltenorOptFrauHerr" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Titel" runat="server">Titel</asp:Label></td><td><asp:TextBox id="txtPTitel" runat="server" Columns="20" /></td></tr>
<tr><td><asp:Label id="Lan__Zuname" runat="server">Zuname</asp:Label><asp:Label id="Lan__ZunameStern" runat="server"> *</asp:Label></td><td><asp:TextBox id="txtPZuname" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__Vorname" runat="server">Vorname</asp:Label><asp:Label id="Lan__VornameStern" runat="server"> *</asp:Label></td><td><asp:TextBox id="txtPVorname" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__Geburtsdatum" runat="server">Geburtsdatum</asp:Label> *</td><td><asp:TextBox id="txtGeburtsdatumTag" runat="server" Columns="2" />.<asp:TextBox id="txtGeburtsdatumMonat" runat="server" Columns="2" />.<asp:TextBox id="txtGeburtsdatumJahr" runat="server" Columns="4" /> <asp:Label id="Lan__Datumsformat1" runat="server">(TT.MM.JJJJ)</asp:Label></td></tr>
<tr><td><asp:Label id="Lan__GDB_Behinderung" runat="server">Grad der Behinderung</asp:Label></td><td><asp:TextBox id="txtPGDB_Behinderung" runat="server" Columns="3" /></td></tr>
<tr><td><asp:Label id="Lan__Schwerbehindert" runat="server">Schwerbehindert</asp:Label></td><td><input type="checkbox" id="txtPSchwerbehindert" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Stand" runat="server">Stand</asp:Label> *</td><td><asp:TextBox id="txtStandTag" runat="server" Columns="2" />.<asp:TextBox id="txtStandMonat" runat="server" Columns="2" />.<asp:TextBox id="txtStandJahr" runat="server" Columns="4" /> <asp:Label id="Lan__Datumsformat2" runat="server">(TT.MM.JJJJ)</asp:Label></td></tr>
<tr><td><asp:Label id="Lan__Strasse" runat="server">Straße</asp:Label><asp:Label id="Lan__StrasseStern" runat="server"> *</asp:Label></td><td><asp:TextBox id="txtPStrasse" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__NPLZ" runat="server">Land/PLZ/Ort</asp:Label><asp:Label id="LanLan__dPLZOrtStern" runat="server"> *</asp:Label></td><td><asp:TextBox id="txtPNPLZ" runat="server" Columns="3" /> <asp:TextBox id="txtPPLZ" runat="server" Columns="6" /> <asp:TextBox id="txtPOrt" runat="server" Columns="30" /></td></tr>
<tr><td><asp:Label id="Lan__Telefon" runat="server">Telefon</asp:Label></td><td><asp:TextBox id="txtPTelefon" runat="server" Columns="30" /></td></tr>
<tr><td><asp:Label id="Lan__Familienstand" runat="server">Familienstand</asp:Label></td><td><asp:TextBox id="txtPFamilienstand" runat="server" Columns="20" /></td></tr>
<tr><td><asp:Label id="Lan__AnzahlKinder" runat="server">Anzahl Kinder</asp:Label></td><td><asp:TextBox id="txtPAnzahlKinder" runat="server" Columns="2" /></td></tr>
<tr><td><asp:Label id="Lan__LetzteTaetigkeit" runat="server">Letzte Tätigkeit</asp:Label></td><td><asp:TextBox id="txtPTaetigkeit" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__Status" runat="server">Status</asp:Label></td><td><uc:drpStatus id="meltenorDrpStatus" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Arbeitsunfaehig" runat="server">Arbeitsunfähig</asp:Label></td><td><input type="checkbox" id="txtPArbeitsunfaehig" runat="server" /></td></tr>
<tr><td><asp:Label id="Lan__Arzt" runat="server">Arzt</asp:Label></td><td><asp:TextBox id="txtPArzt" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__ICD_Diagnose" runat="server">ICD-Diagnose</asp:Label></td><td><asp:TextBox id="txtPICD_Diagnose" runat="server" Columns="20" /></td></tr>
<tr><td><asp:Label id="Lan__Hautpdiagnose" runat="server">Hauptdiagnose</asp:Label></td><td><asp:TextBox id="txtPHauptdiagnose" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__Diagnose" runat="server">Weitere Diagnosen</asp:Label></td><td><asp:TextBox id="txtPDiagnose" runat="server" TextMode="MultiLine" Rows="3" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__RehaMassnahmen" runat="server">Reha-Maßnahmen</asp:Label></td><td><asp:TextBox id="txtPRehaMassnahmen" runat="server" TextMode="MultiLine" Rows="3" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__Berufsanamnese" runat="server">Berufsanamnese</asp:Label></td><td><asp:TextBox id="txtPBerufsanamnese" runat="server" TextMode="MultiLine" Rows="3" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__Bemerkung" runat="server">Bemerkung</asp:Label></td><td><asp:TextBox id="txtPBemerkung" runat="server" TextMode="MultiLine" Rows="3" Columns="40" /></td></tr>
<tr><td><asp:Label id="Lan__LizenzMELTENOR" runat="server">Lizenz</asp:Label></td><td><asp:Label id="txtPLizenzMELTENOR" runat="server"></asp:Label></td></tr>
</table>
<asp:Panel id="pnlBearbeiten" runat="server"><table>
<tr><td><asp:Label id="Lan__Erstelltvon" runat="server">Erstellt von</asp:Label></td><td><asp:Label id="txtPerstelltvon" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__Erstelltam" runat="server">Erstellt am</asp:Label></td><td><asp:Label id="txtPerstelltam" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__Geaendertvon" runat="server">Geändert von</asp:Label></td><td><asp:Label id="txtPgeaendertvon" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__Geaendertam" runat="server">Geändert am</asp:Label></td><td><asp:Label id="txtPgeaendertam" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__Rechte" runat="server">Ihr Recht</asp:Label></td><td><asp:Label id="txtRechte" runat="server"></asp:Label></td></tr>
<tr><td><asp:Label id="Lan__AnzFaehigkeiten" runat="server">Fähigkeitsprofile</asp:Label></td><td><asp:Label id="txtPAnzFaehigkeiten" runat="server"></asp:Label></td></tr>
</table></asp:Panel>
<p><asp:Button id="btnSpeichern_2" runat="server" Text="Speichern" /> <asp:Button id="btnLoeschen_2" runat="server" Text="Löschen" /> <asp:Button id="btnAbbrechen_2" runat="server" Text="Abbrechen" /></p>
</form>
</body></html>
