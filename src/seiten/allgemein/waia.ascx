<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.waia" %>
