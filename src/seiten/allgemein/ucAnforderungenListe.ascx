<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucAnforderungenListe" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="waiGrid.ascx" %>
<uc:waiGrid id="Liste" runat="server" />
<p><asp:Button id="btnNeueAnforderung" runat="server" Text="Neues Anforderungsprofil" /></p>
