<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucFaehigkeitenListe" %>
<%@ Register TagPrefix="uc" TagName="waiGrid" Src="waiGrid.ascx" %>
<asp:Button id="btnNeueFaehigkeit" runat="server" Text="Neues Fähigkeitsprofil" />
<uc:waiGrid id="Liste" runat="server" summary="Fähigkeitsprofile" />
