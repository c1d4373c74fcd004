Partial Public Class anforderungenListe

    '''<summary>
    '''lblTitelAnforderungsliste Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents lblTitelAnforderungsliste As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnAbbrechen Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents btnAbbrechen As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''kontextHilfe Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents kontextHilfe As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ucKontextHilfe Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld.
    '''</remarks>
    Protected WithEvents ucKontextHilfe As Global.nornetia.ucKontextHilfe
End Class
