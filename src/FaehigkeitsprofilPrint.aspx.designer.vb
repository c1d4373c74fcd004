Option Strict On
Option Explicit On

Partial Public Class faehigkeitDrucken

    '''<summary>
    '''Lan__DStand control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DStand As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DGeaendertam control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DGeaendertam As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DGeaendertvon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DGeaendertvon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DErstelltVon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DErstelltVon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DErstelltAm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DErstelltAm As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DLizenzMELTENOR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DLizenzMELTENOR As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPFachrichtung control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPFachrichtung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPArbeitsaufgabe control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPArbeitsaufgabe As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPArbeitsorte control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPArbeitsorte As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPEinzelneAufgaben control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPEinzelneAufgaben As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPNotwendigeQualifikationen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPNotwendigeQualifikationen As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPNotQualDetail control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPNotQualDetail As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPErstelltVon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPErstelltVon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPLizenzMELTENOR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPLizenzMELTENOR As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtStand control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStand As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPArbeitsmarkt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPArbeitsmarkt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPErstelltAm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPErstelltAm As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPGeaendertAm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPGeaendertAm As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDeckblatt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DDeckblatt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnAbbrechen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAbbrechen As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnAbbrechen_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAbbrechen_2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Lan__DHauptmerkmale control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DHauptmerkmale As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailanalyse1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DDetailanalyse1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPTaetigkeit_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPTaetigkeit_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBemerkungen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DBemerkungen As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlBemerkungen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlBemerkungen As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlMelbaLogo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlMelbaLogo As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlMelbaLogo1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlMelbaLogo1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlMeltenorBogens control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlMeltenorBogens As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Lan__DKlient control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DKlient As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DKlient_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DKlient_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlient_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlient_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DAuftraggeber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DAuftraggeber As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPAuftraggeber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPAuftraggeber As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DKostentraeger control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DKostentraeger As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKostentraeger control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKostentraeger As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPICD_Diagnose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPICD_Diagnose As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DHautpdiagnose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DHautpdiagnose As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPHauptdiagnose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPHauptdiagnose As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DHautpdiagnose_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DHautpdiagnose_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPDiagnose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPDiagnose As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DUntersuchungsgrund control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DUntersuchungsgrund As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPUntersuchungsgrund control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPUntersuchungsgrund As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBemerkung control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DBemerkung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBemerkung control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPBemerkung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBemerkungDatenerhebung control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DBemerkungDatenerhebung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBemerkungDatenerhebung control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPBemerkungDatenerhebung As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFaehigkeitsprofil control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DFaehigkeitsprofil As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DICD_Diagnose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DICD_Diagnose As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFaehigkeitsprofil_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DFaehigkeitsprofil_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFaehigkeitsprofil_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DFaehigkeitsprofil_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DKlient_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DKlient_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlient_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlient_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFaehigkeitsprofil_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DFaehigkeitsprofil_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DKlient_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DKlient_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlient_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlient_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFaehigkeitsprofil_5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DFaehigkeitsprofil_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DKlient_5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DKlient_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlient_5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlient_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFaehigkeitsprofil_6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DFaehigkeitsprofil_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DKlient_6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DKlient_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlient_6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlient_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFaehigkeitsprofil_7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DFaehigkeitsprofil_7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DKlient_7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DKlient_7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlient_7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlient_7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlient control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlient As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlientVollname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlientVollname As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlientVollname_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlientVollname_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlientVollname_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlientVollname_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlientVollname_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlientVollname_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlientVollname_5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlientVollname_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlientVollname_6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlientVollname_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlientVollname_7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlientVollname_7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DFaehigkeitsprofil_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DFaehigkeitsprofil_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblName_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblName_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPKlientVollname_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPKlientVollname_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPHauptdiagnose_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPHauptdiagnose_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DBearbeiter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DBearbeiter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPBearbeiter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPBearbeiter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DLizenz control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DLizenz As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPLizenzMELTENOR_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPLizenzMELTENOR_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDatum control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DDatum As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtStand_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStand_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailAnalyseFaehigkeit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DDetailAnalyseFaehigkeit As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblName_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblName_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailAnalyseFaehigkeit_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DDetailAnalyseFaehigkeit_1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblName_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblName_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailAnalyseFaehigkeit_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DDetailAnalyseFaehigkeit_2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblName_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblName_4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Lan__DDetailAnalyseFaehigkeit_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DDetailAnalyseFaehigkeit_3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblName_5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblName_5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblName_6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblName_6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBemerkungen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBemerkungen As Global.System.Web.UI.WebControls.Table

    '''<summary>
    '''Lan__DWeitereDiagnose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lan__DWeitereDiagnose As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPGeaendertVon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPGeaendertVon As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''pnlHauptBogen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlHauptBogen As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlBogen1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlBogen1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlBogen2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlBogen2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlBogen3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlBogen3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlBogen4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlBogen4 As Global.System.Web.UI.WebControls.Panel

End Class
