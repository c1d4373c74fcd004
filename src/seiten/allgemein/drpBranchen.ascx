<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.drpBranchen" %>
<asp:DropDownList id="l" runat="server" />
