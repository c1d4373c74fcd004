Option Strict On
Option Explicit On


Partial Public Class anforderungDrucken

    '''<summary>
    '''txtBetriebsgroesse-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtBetriebsgroesse As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtNotwendigeQualifikationen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtNotwendigeQualifikationen As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DTaetigkeit-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DTaetigkeit As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DStand-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DStand As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFirma-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DFirma As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAbteilung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAbteilung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBranche-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DBranche As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBrancheDetail-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DBrancheDetail As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBetriebsgroesse-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DBetriebsgroesse As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAnsprechpartner-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAnsprechpartner As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DTelefon-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DTelefon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBeruf-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DBeruf As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFachrichtung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DFachrichtung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DArbeitsaufgabe-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DArbeitsaufgabe As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DArbeitsorte-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DArbeitsorte As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DArbeitsmarkt-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DArbeitsmarkt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DEinzelneAufgaben-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DEinzelneAufgaben As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DNotwendigeQualifikationen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DNotwendigeQualifikationen As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DNotQualDetail2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DNotQualDetail2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DGeaendertam-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DGeaendertam As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DGeaendertvon-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DGeaendertvon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DErstelltVon-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DErstelltVon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DErstelltAm-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DErstelltAm As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DLizenzMELTENOR-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DLizenzMELTENOR As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPFirmenname-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPFirmenname As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBrancheDetail-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPBrancheDetail As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPAnsprechpartner-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPAnsprechpartner As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTelefon-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTelefon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTaetigkeit-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTaetigkeit As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBeruf-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPBeruf As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPFachrichtung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPFachrichtung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPArbeitsaufgabe-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPArbeitsaufgabe As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPArbeitsorte-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPArbeitsorte As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPEinzelneAufgaben-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPEinzelneAufgaben As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPNotwendigeQualifikationen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPNotwendigeQualifikationen As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPNotQualDetail-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPNotQualDetail As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPErstelltVon-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPErstelltVon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPLizenzMELTENOR-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPLizenzMELTENOR As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtStand-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtStand As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPFirmaAbteilung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPFirmaAbteilung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBranche-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPBranche As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBetriebsgroesse-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPBetriebsgroesse As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtArbeitsmarkt-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtArbeitsmarkt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPErstelltAm-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPErstelltAm As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPGeaendertAm-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPGeaendertAm As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAnforderungsprofil-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAnforderungsprofil As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDeckblatt-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDeckblatt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnAbbrechen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents btnAbbrechen As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnAbbrechen_2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents btnAbbrechen_2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Lan__DAnforderungsprofil_2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAnforderungsprofil_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DHauptmerkmale-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DHauptmerkmale As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DTaetigkeit_2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DTaetigkeit_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTaetigkeit_2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTaetigkeit_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAnforderungsprofil_3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAnforderungsprofil_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailanalyse1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDetailanalyse1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DTaetigkeit_3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DTaetigkeit_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTaetigkeit_3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTaetigkeit_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAnforderungsprofil_4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAnforderungsprofil_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DTaetigkeit_4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DTaetigkeit_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTaetigkeit_4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTaetigkeit_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAnforderungsprofil_5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAnforderungsprofil_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DTaetigkeit_5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DTaetigkeit_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTaetigkeit_5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTaetigkeit_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAnforderungsprofil_6-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAnforderungsprofil_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DTaetigkeit_6-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DTaetigkeit_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTaetigkeit_6-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTaetigkeit_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAnforderungsprofil_7-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAnforderungsprofil_7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBemerkungen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DBemerkungen As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlBemerkungen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlBemerkungen As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Lan__DTaetigkeit_7-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DTaetigkeit_7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTaetigkeit_7-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTaetigkeit_7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlMelbaLogo-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlMelbaLogo As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlMelbaLogo1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlMelbaLogo1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlMeltenorDaten-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlMeltenorDaten As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlMeltenorDaten1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlMeltenorDaten1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlMeltenorBogens-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlMeltenorBogens As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblTaetigkeit-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblTaetigkeit As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTaetigkeit_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblTaetigkeit_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTaetigkeit_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTaetigkeit_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFirma_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DFirma_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPFirmenname_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPFirmenname_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBearbeiter-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DBearbeiter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBearbeiter-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPBearbeiter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DLizenz-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DLizenz As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPLizenzMELTENOR_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPLizenzMELTENOR_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDatum-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDatum As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtStand_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtStand_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDAnsprechpartner_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDAnsprechpartner_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPAnsprechpartner_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPAnsprechpartner_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DTelefon_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DTelefon_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTelefon_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPTelefon_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailAnalyseAnforderung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDetailAnalyseAnforderung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTaetigkeit_2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblTaetigkeit_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailAnalyseAnforderung_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDetailAnalyseAnforderung_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailanalyse2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDetailanalyse2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTaetigkeit_3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblTaetigkeit_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailAnalyseAnforderung_2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDetailAnalyseAnforderung_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailanalyse3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDetailanalyse3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTaetigkeit_4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblTaetigkeit_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailAnalyseAnforderung_3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDetailAnalyseAnforderung_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTaetigkeit_5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblTaetigkeit_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTaetigkeit_6-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents lblTaetigkeit_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPGeaendertVon-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPGeaendertVon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlHauptBogen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlHauptBogen As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlBogen1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlBogen1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlBogen2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlBogen2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlBogen3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlBogen3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Lan__DArbeitsmittel-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DArbeitsmittel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPArbeitsmittel-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPArbeitsmittel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DLohnGehalt-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DLohnGehalt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPLohnGehalt-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPLohnGehalt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBemerkung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DBemerkung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBemerkung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPBemerkung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DZusatzqualifikation-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DZusatzqualifikation As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPFormaleQualifikationen-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPFormaleQualifikationen As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBemerkungDatenerhebung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DBemerkungDatenerhebung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBemerkungDatenerhebung-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtPBemerkungDatenerhebung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAnforderungsprofil_1-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DAnforderungsprofil_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTaetigkeit_2-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtTaetigkeit_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTaetigkeit_3-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtTaetigkeit_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTaetigkeit_4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtTaetigkeit_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailanalyse4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents Lan__DDetailanalyse4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTaetigkeit_5-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtTaetigkeit_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTaetigkeit_6-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents txtTaetigkeit_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlBogen4-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Automatisch generiertes Feld
    '''Um Änderungen vorzunehmen, verschieben Sie die Felddeklaration aus der Designerdatei in die Code-Behind-Datei.
    '''</remarks>
    Protected WithEvents pnlBogen4 As Global.System.Web.UI.WebControls.Panel
End Class
