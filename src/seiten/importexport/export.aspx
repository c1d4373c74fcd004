<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.export" %>
<%@ Register TagPrefix="uc" TagName="navigation" Src="../allgemein/navigation.ascx" %>
<%@ Register TagPrefix="uc" TagName="kontextHilfe" Src="../allgemein/ucKontextHilfe.ascx" %>
<html><head><title>Exportieren</title>

</head>
<body>
<form id="Form1" method="post" runat="server">
<uc:navigation id="navigation" runat="server" typ="mtService" />
<h1><asp:Label id="lblUeberschriftExport" runat="server" /></h1>
<uc:kontextHilfe id="UcKontextHilfe1" runat="server" />
<asp:Panel id="kontextHilfe" runat="server" Visible="false"><p>Geben Sie die Benutzer-IDs der Empfänger und zweimal ein Kennwort mit mindestens 8 Zeichen ein. Die Empfänger brauchen das Kennwort zum Importieren.</p></asp:Panel>
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" /><asp:Label id="Platzhalter" runat="server" />
<asp:Panel id="pnlformular" runat="server">
 <p><asp:Label id="Lan__BenutzerIDE" runat="server">Benutzer-IDs der Empfänger</asp:Label></p>
 <asp:DataGrid id="Liste" runat="server" AutoGenerateColumns="false" ShowHeader="false">
  <Columns>
   <asp:BoundColumn DataField="HTML" />
   <asp:BoundColumn DataField="HTMLDelete" />
  </Columns>
 </asp:DataGrid>
 <asp:Button id="btnNeueZeilenEinfuegen" runat="server" Text="Weitere Zeilen" /><br />
 <asp:Label id="Lan__PwdExport_1" runat="server" AssociatedControlID="txtPWD1">Kennwort</asp:Label>
 <asp:TextBox id="txtPWD1" runat="server" TextMode="Password" /><asp:Label id="lblplatzhalter1" runat="server" /><br />
 <asp:Label id="Lan__PwdExportWiederholung" runat="server" AssociatedControlID="txtPWD2">Kennwort</asp:Label>
 <asp:Label id="Lan__PwdExportWiederholungWieder" runat="server">wiederholen</asp:Label>
 <asp:TextBox id="txtPWD2" runat="server" TextMode="Password" /><asp:Label id="lblplatzhalter2" runat="server" /><br />
 <div id="RowSensibleDaten" runat="server">
  <span id="Lan__ExportSensibleDaten" runat="server">Einige gewählte Objekte dürfen Sie nur lesen; ihr Besitzer muss dem Export zustimmen.</span><br />
  <asp:CheckBox id="cbExportSensibleDaten" runat="server" /> <span id="Lan__ZustimmungIstErfolgt" runat="server">Die Zustimmung des Besitzers liegt vor.</span>
 </div>
 <asp:Button id="btnExport" runat="server" Text="Exportieren" /> <asp:Button id="btnZurueck" runat="server" Text="Zurück" />
 <asp:Label id="lblplatzhalter3" runat="server" />
</asp:Panel>
<asp:Panel id="pnlDownload" runat="server" Visible="false">
 <p>Die Exportdatei ist bereit: <asp:HyperLink id="LinkExportdatei" runat="server">Exportdatei herunterladen</asp:HyperLink></p>
 <asp:Label id="lblplatzhalter4" runat="server" />
</asp:Panel>
</form>
</body></html>
