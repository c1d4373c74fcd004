<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucVergleichListe" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="waiGrid.ascx" %>
<asp:Label id="lblMeldung" runat="server" CssClass="fehler" />
<uc:waiGrid id="Liste" runat="server" />
<p><asp:Button id="btnVergleicheSpeichern" runat="server" Text="Ausgewählte speichern" />
<asp:Button id="btnVergleicheLoeschen" runat="server" Text="Ausgewählte löschen" />
<asp:Button id="btnAktualisieren" runat="server" Text="Aktualisieren" Visible="false" /></p>
