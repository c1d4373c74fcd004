<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucKlientenListe" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="waiGrid.ascx" %>
<p><asp:Button id="btnNeuerKlient" runat="server" Text="Neuer Klient" /></p>
<uc:waiGrid id="Liste" runat="server" />
