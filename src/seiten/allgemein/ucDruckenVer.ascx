<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucDruckenVer" %>
<asp:Button id="btnDruckenVer" runat="server" Text="Drucken" CssClass="cbtn" />
<asp:Button id="btnDruckenVerErg" runat="server" Text="Ergebnisse drucken" CssClass="cbtn" />
<asp:Button id="btnDruckenVerVer" runat="server" Text="Ergebnisse als Verlauf drucken" CssClass="cbtn" Visible="false" />
