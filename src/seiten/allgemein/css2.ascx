<%@ Control Language="C#" AutoEventWireup="false" Inherits="nornetia.css2" %>
