<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.LegendeVergleiche" %>
<table class="legende">
<tr><td><img src="../../bilder/A_FFmin.gif" alt="A-FF min"></td><td><asp:Label id="lblA_FFMin" runat="server" /></td>
 <td><img src="../../bilder/AA_Fmin.gif" alt="AA-F min"></td><td><asp:Label id="lblAA_FMin" runat="server" /></td></tr>
<tr><td><img src="../../bilder/A_AAmax.gif" alt="A-AA max"></td><td><asp:Label id="lblA_AAMax" runat="server" /></td>
 <td><img src="../../bilder/A_AAmin.gif" alt="A-AA min"></td><td><asp:Label id="lblA_AAMin" runat="server" /></td></tr>
<tr><td><img src="../../bilder/F_FFmax.gif" alt="F-FF max"></td><td><asp:Label id="lblF_FFMax" runat="server" /></td>
 <td><img src="../../bilder/F_FFmin.gif" alt="F-FF min"></td><td><asp:Label id="lblF_FFMin" runat="server" /></td></tr>
</table>
