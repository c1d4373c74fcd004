<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucFirmenListe" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="waiGrid.ascx" %>
<p><asp:Button id="btnNeueFirma" runat="server" Text="Neue Firma" /></p>
<uc:waiGrid id="Liste" runat="server" />
