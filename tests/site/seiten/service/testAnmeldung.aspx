<%@ Page Language="C#" AutoEventWireup="false" Inherits="nornetia.Tests.testAnmeldung" %>
