<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeProfile" %>
<table class="legende">
<tr><td colspan="4"><asp:Label id="Lan__Legende" runat="server">Legende</asp:Label> <asp:Label id="Lan__Fae" runat="server">(Profiltyp und Zustand des verglichenen Profils)</asp:Label></td></tr>
<tr><td><img src="../../bilder/Anf.gif" alt="A"></td><td><asp:Label id="lblAnforderung" runat="server" /></td>
 <td><img src="../../bilder/linkProfilChanged.gif" alt="!"></td><td><asp:Label id="lblProfilGeaendert" runat="server" /></td></tr>
<tr><td><img src="../../bilder/Fae.gif" alt="F"></td><td><asp:Label id="lblFaehigkeit" runat="server" /></td>
 <td><img src="../../bilder/linkProfilUnavailable.gif" alt="x"></td><td><asp:Label id="lblProfilNichtVerfuegbar" runat="server" /></td></tr>
</table>
