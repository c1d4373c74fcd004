<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.klientDrucken" %>
<html><head><title>Klient</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<p><asp:Button id="btnAbbrechen" runat="server" Text="Zurück" /></p>
<h1>Klient</h1>
<table>
<tr><td>Anrede</td><td><asp:Label id="txtPAnrede" runat="server"></asp:Label></td></tr>
<tr><td>Titel</td><td><asp:Label id="txtPTitel" runat="server"></asp:Label></td></tr>
<tr><td>Zuname</td><td><asp:Label id="txtPZuname" runat="server"></asp:Label></td></tr>
<tr><td>Vorname</td><td><asp:Label id="txtPVorname" runat="server"></asp:Label></td></tr>
<tr><td>Geburtsdatum</td><td><asp:Label id="txtGeburtsdatum" runat="server"></asp:Label></td></tr>
<tr><td>Grad der Behinderung</td><td><asp:Label id="txtPGDB_Behinderung" runat="server"></asp:Label></td></tr>
<tr><td>Schwerbehindert</td><td><asp:Label id="txtSchwerbehindert" runat="server"></asp:Label></td></tr>
<tr><td>Stand</td><td><asp:Label id="txtStand" runat="server"></asp:Label></td></tr>
<tr><td>Straße</td><td><asp:Label id="txtPStrasse" runat="server"></asp:Label></td></tr>
<tr><td>Land</td><td><asp:Label id="txtPNPLZ" runat="server"></asp:Label></td></tr>
<tr><td>PLZ</td><td><asp:Label id="txtPPLZ" runat="server"></asp:Label></td></tr>
<tr><td>Ort</td><td><asp:Label id="txtPOrt" runat="server"></asp:Label></td></tr>
<tr><td>Telefon</td><td><asp:Label id="txtPTelefon" runat="server"></asp:Label></td></tr>
<tr><td>Familienstand</td><td><asp:Label id="txtPFamilienstand" runat="server"></asp:Label></td></tr>
<tr><td>Anzahl Kinder</td><td><asp:Label id="txtPAnzahlKinder" runat="server"></asp:Label></td></tr>
<tr><td>Letzte Tätigkeit</td><td><asp:Label id="txtPTaetigkeit" runat="server"></asp:Label></td></tr>
<tr><td>Status</td><td><asp:Label id="txtStatus" runat="server"></asp:Label></td></tr>
<tr><td>Arbeitsunfähig</td><td><asp:Label id="txtArbeitsunfaehig" runat="server"></asp:Label></td></tr>
<tr><td>Arzt</td><td><asp:Label id="txtPArzt" runat="server"></asp:Label></td></tr>
<tr><td>ICD-Diagnose</td><td><asp:Label id="txtPICD_Diagnose" runat="server"></asp:Label></td></tr>
<tr><td>Hauptdiagnose</td><td><asp:Label id="txtPHauptdiagnose" runat="server"></asp:Label></td></tr>
<tr><td>Diagnose</td><td><asp:Label id="txtPDiagnose" runat="server"></asp:Label></td></tr>
<tr><td>Reha-Maßnahmen</td><td><asp:Label id="txtPRehaMassnahmen" runat="server"></asp:Label></td></tr>
<tr><td>Berufsanamnese</td><td><asp:Label id="txtPBerufsanamnese" runat="server"></asp:Label></td></tr>
<tr><td>Bemerkung</td><td><asp:Label id="txtPBemerkung" runat="server"></asp:Label></td></tr>
<tr><td>Fähigkeitsprofile</td><td><asp:Label id="txtPAnzFaehigkeiten" runat="server"></asp:Label></td></tr>
<tr><td>Erstellt von</td><td><asp:Label id="txtPErstelltVon" runat="server"></asp:Label></td></tr>
<tr><td>Erstellt am</td><td><asp:Label id="txtPErstelltAm" runat="server"></asp:Label></td></tr>
<tr><td>Geändert von</td><td><asp:Label id="txtPGeaendertVon" runat="server"></asp:Label></td></tr>
<tr><td>Geändert am</td><td><asp:Label id="txtPGeaendertAm" runat="server"></asp:Label></td></tr>
<tr><td>Lizenz</td><td><asp:Label id="txtPLizenzMELTENOR" runat="server"></asp:Label></td></tr>
</table>
<p><asp:Button id="btnAbbrechen_2" runat="server" Text="Zurück" /></p>
</form>
</body></html>
