<%@ Application Inherits="nornetia.Global" Language="C#" %>
