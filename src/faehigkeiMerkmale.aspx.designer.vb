Partial Public Class faehigkeiMerkmale

    '''<summary>
    '''btnLoeschen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnLoeschen As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSpeichern control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSpeichern As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnAbbrechen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAbbrechen As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSpeichern_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSpeichern_2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnLoeschen_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnLoeschen_2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnAbbrechen_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAbbrechen_2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnProfilDaten control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnProfilDaten As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''pnlHauptBogen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlHauptBogen As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txtKlient control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKlient As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtStand control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStand As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtBearbeiter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBearbeiter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtLizenzMELTENOR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLizenzMELTENOR As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtHauptdiagnose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHauptdiagnose As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__FaehigkeitsprofilMerkmale control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__FaehigkeitsprofilMerkmale As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__Klient control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Klient As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__Stand control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Stand As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__Bearbeiter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Bearbeiter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__LizenzMELTENOR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__LizenzMELTENOR As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''imgMelbaLogo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents imgMelbaLogo As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''lblMeldung control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblMeldung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnRechte control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnRechte As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btn_AnzeigeModus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_AnzeigeModus As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''kontextHilfe control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents kontextHilfe As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Lan__Hauptdiagnose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__Hauptdiagnose As Global.System.Web.UI.WebControls.Label
End Class
