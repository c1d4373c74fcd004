Option Strict Off
Option Explicit On

Partial Public MustInherit Class ucFaehigkeitenListe

    '''<summary>
    '''Liste-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld in die Designerdatei verschieben.
    '''</remarks>
    Protected WithEvents Liste As waiGrid

    '''<summary>
    '''btnNeueFaehigkeit-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''Zum Ändern Feld in die Designerdatei verschieben.
    '''</remarks>
    Protected WithEvents btnNeueFaehigkeit As Global.System.Web.UI.WebControls.Button
End Class
