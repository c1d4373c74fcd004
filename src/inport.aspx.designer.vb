Partial Public Class import

    '''<summary>
    '''btnImport-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents btnImport As System.Web.UI.WebControls.Button

    '''<summary>
    '''lblplatzhalter1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents lblplatzhalter1 As System.Web.UI.WebControls.Label

    '''<summary>
    '''lblplatzhalter2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents lblplatzhalter2 As System.Web.UI.WebControls.Label

    '''<summary>
    '''lblMeldung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPWD-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents txtPWD As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''uploadImportdatei-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents uploadImportdatei As System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''Lan__PasswortExport-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents Lan__PasswortExport As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__UeberschriftImport-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents Lan__UeberschriftImport As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__ImportTyp-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents Lan__ImportTyp As System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__ImportDatei-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents Lan__ImportDatei As System.Web.UI.WebControls.Label

    '''<summary>
    '''rbNormal-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents rbNormal As System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rbBeispielprofile-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents rbBeispielprofile As System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rbBeispielprofileVorschlag-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents rbBeispielprofileVorschlag As System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''Lan__Beispielprofile-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents Lan__Beispielprofile As System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Lan__BeispielprofileVorschlaege-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents Lan__BeispielprofileVorschlaege As System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Lan__Normal-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents Lan__Normal As System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''kontextHilfe-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents kontextHilfe As System.Web.UI.WebControls.Panel

    '''<summary>
    '''UcKontextHilfe1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld. 
    '''Zum Ändern verschieben Sie die Felddeklaration aus der Designerdatei in die Codedatei.
    '''</remarks>
    Protected WithEvents UcKontextHilfe1 As ucKontextHilfe
End Class
