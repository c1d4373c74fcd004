Option Strict Off
Option Explicit On

Partial Public MustInherit Class c

    '''<summary>
    '''drpArbeitsmarkt-Steuerelement.
    '''</summary>
    Protected WithEvents drpArbeitsmarkt As System.Web.UI.WebControls.DropDownList

End Class
