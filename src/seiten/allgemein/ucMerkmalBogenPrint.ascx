<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucMerkmalBogenPrint" %>
<%@ Register TagPrefix="uc" TagName="DADurchgefuehrt" Src="LegendeDADurchgefuehrt.ascx" %>
<%@ Register TagPrefix="uc" TagName="DAVorhanden" Src="LegendeDAVorhanden.ascx" %>
<%@ Register TagPrefix="uc" TagName="PWerteA" Src="LegendePWerteA.ascx" %>
<%@ Register TagPrefix="uc" TagName="PWerteF" Src="LegendePWerteF.ascx" %>
<%@ Register TagPrefix="uc" TagName="PWerteMelbaA" Src="LegendePWerteMelbaA.ascx" %>
<%@ Register TagPrefix="uc" TagName="PWerteMelbaF" Src="LegendePWerteMelbaF.ascx" %>
<%@ Register TagPrefix="uc" TagName="Uebereinstimmung" Src="LegendeUebereinstimmung.ascx" %>
<%@ Register TagPrefix="uc" TagName="BM" Src="LegendeBM.ascx" %>
<%@ Register TagPrefix="uc" TagName="HBedarf" Src="LegendeHBedarf.ascx" %>
<%@ Register TagPrefix="uc" TagName="JN" Src="LegendeJN.ascx" %>
<asp:Panel id="pnlBogen" runat="server" />
<asp:Panel id="pnlLegende" runat="server" Visible="false" CssClass="legende">
<asp:Panel id="pnlLegendeProfil" runat="server" Visible="false">
<asp:Panel id="pnlLegendeProfilWerte" runat="server">
<uc:PWerteA id="ucLegendePWerteA" runat="server" Visible="false" />
<uc:PWerteF id="ucLegendePWerteF" runat="server" Visible="false" />
<uc:BM id="ucLegendeBM" runat="server" />
<uc:DADurchgefuehrt id="ucLegendeDADurchgefuehrt" runat="server" />
<uc:DAVorhanden id="ucLegendeDAVorhanden" runat="server" />
</asp:Panel>
</asp:Panel>
<asp:Panel id="pnlLegendeMelba" runat="server" Visible="false">
<uc:PWerteMelbaA id="ucLegendePWerteMelbaA" runat="server" Visible="false" />
<uc:PWerteMelbaF id="ucLegendePWerteMelbaF" runat="server" Visible="false" />
<uc:JN id="ucLegendeJN" runat="server" />
</asp:Panel>
<asp:Panel id="pnlLegendeVergleich" runat="server" Visible="false">
<uc:Uebereinstimmung id="ucLegendeUebereinstimmung" runat="server" />
<uc:HBedarf id="ucLegendeHBedarf" runat="server" />
</asp:Panel>
</asp:Panel>
