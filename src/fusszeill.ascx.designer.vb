Option Strict Off
Option Explicit On

Partial Public MustInherit Class ucDruckFussZeile

    '''<summary>
    '''Label1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld in die Designerdatei verschieben.
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
End Class
