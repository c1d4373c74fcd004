''' <summary>
''' Static legend of the print sheet: detail analysis carried out; text in markup.
''' </summary>
Public MustInherit Class LegendeDADurchgefuehrt
    Inherits System.Web.UI.UserControl
End Class

''' <summary>
''' Static legend of the print sheet: detail analysis present; text in markup.
''' </summary>
Public MustInherit Class LegendeDAVorhanden
    Inherits System.Web.UI.UserControl
End Class
