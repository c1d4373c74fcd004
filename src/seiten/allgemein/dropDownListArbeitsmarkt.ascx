<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.c" %>
<asp:DropDownList id="drpArbeitsmarkt" runat="server"><asp:ListItem Value=""></asp:ListItem><asp:ListItem Value="1"></asp:ListItem><asp:ListItem Value="2"></asp:ListItem><asp:ListItem Value="3"></asp:ListItem><asp:ListItem Value="4"></asp:ListItem></asp:DropDownList>
