<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.ucMerkmalBogen" %>
<%@ Register TagPrefix="uc" TagName="ZumDBogen" Src="LegendeZumDBogen.ascx" %>
<%@ Register TagPrefix="uc" TagName="ZumHBogen" Src="LegendeZumHBogen.ascx" %>
<%@ Register TagPrefix="uc" TagName="HMVonDMGeaendert" Src="LegendeHMvonDMGeaendert.ascx" %>
<%@ Register TagPrefix="uc" TagName="PWerteA" Src="LegendePWerteA.ascx" %>
<%@ Register TagPrefix="uc" TagName="PWerteF" Src="LegendePWerteF.ascx" %>
<%@ Register TagPrefix="uc" TagName="PWerteMelbaA" Src="LegendePWerteMelbaA.ascx" %>
<%@ Register TagPrefix="uc" TagName="PWerteMelbaF" Src="LegendePWerteMelbaF.ascx" %>
<%@ Register TagPrefix="uc" TagName="Uebereinstimmung" Src="LegendeUebereinstimmung.ascx" %>
<%@ Register TagPrefix="uc" TagName="BM" Src="LegendeBM.ascx" %>
<%@ Register TagPrefix="uc" TagName="JN" Src="LegendeJN.ascx" %>
<%@ Register TagPrefix="uc" TagName="HBedarf" Src="LegendeHBedarf.ascx" %>
<asp:Label id="lblOben" runat="server" />
<asp:Panel id="pnlBogen" runat="server" />
<asp:Label id="lblUnten" runat="server" />
<asp:Panel id="pnlLegende" runat="server" CssClass="legende">
<uc:ZumDBogen id="ucLegendeZumDBogen" runat="server" />
<uc:ZumHBogen id="ucLegendeZumHBogen" runat="server" />
<uc:HMVonDMGeaendert id="ucLegendeHMVonDMGeaendert" runat="server" />
<uc:PWerteA id="ucLegendePWerteA" runat="server" />
<uc:PWerteF id="ucLegendePWerteF" runat="server" />
<uc:PWerteMelbaA id="ucLegendePWerteMelbaA" runat="server" />
<uc:PWerteMelbaF id="ucLegendePWerteMelbaF" runat="server" />
<uc:Uebereinstimmung id="ucLegendeUebereinstimmung" runat="server" />
<uc:BM id="ucLegendeBM" runat="server" />
<uc:JN id="ucLegendeJN" runat="server" />
<uc:HBedarf id="ucLegendeHBedarf" runat="server" />
</asp:Panel>
