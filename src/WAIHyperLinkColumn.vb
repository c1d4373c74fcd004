' Hyperlink column adding TitleField, the data field whose value becomes each link's title.
Imports System.Web.UI.WebControls

Public Class WAIHyperLinkColumn
    Inherits HyperLinkColumn
    Public TitleField As String
End Class
