Partial Public Class vergleichErgebnisseDrucken

  '''<summary>
  '''tBemerkungen control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents tBemerkungen As Global.System.Web.UI.WebControls.Table

  '''<summary>
  '''tAbweichungen control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents tAbweichungen As Global.System.Web.UI.WebControls.Table

  '''<summary>
  '''Lan__Abweichungen control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Abweichungen As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtAbweichungen control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtAbweichungen As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtPLizenzMeltenor control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtPLizenzMeltenor As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''btnAbbrechen control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents btnAbbrechen As Global.System.Web.UI.WebControls.Button

  '''<summary>
  '''txtErgebnisse2 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtErgebnisse2 As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''btnAbbrechen_2 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents btnAbbrechen_2 As Global.System.Web.UI.WebControls.Button

  '''<summary>
  '''txtErgebnisse1 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtErgebnisse1 As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Ergebnisse control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Ergebnisse As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''tStatistik control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents tStatistik As Global.System.Web.UI.WebControls.Table

  '''<summary>
  '''Lan__BemerkungenZumProfilVergleich control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__BemerkungenZumProfilVergleich As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''lblZusaetzlichVerglichen control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents lblZusaetzlichVerglichen As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtLStand control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtLStand As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtPLBearbeiter control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtPLBearbeiter As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtPLLizenz control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtPLLizenz As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtRStand control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtRStand As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Ergebnisprotokoll control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Ergebnisprotokoll As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''lblWurdenVerglichen control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents lblWurdenVerglichen As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Statistik control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Statistik As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtPRAnzeigeOhneStand control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtPRAnzeigeOhneStand As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtPRBearbeiter control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtPRBearbeiter As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''__lblVergleichTyp control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents __lblVergleichTyp As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtPRLizenz control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtPRLizenz As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__BearbeitetVon control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__BearbeitetVon As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Datum control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Datum As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtLizenz control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtLizenz As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''lblRProfil control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents lblRProfil As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Am control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Am As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Lizenz control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Lizenz As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtBearbeitungsDatum control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtBearbeitungsDatum As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtPBearbeiter control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtPBearbeiter As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''lblLAnzeige control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents lblLAnzeige As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtLAnzeige control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtLAnzeige As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Berabeiter control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Berabeiter As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtLBearbeiter control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtLBearbeiter As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Lizenz_1 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Lizenz_1 As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtRLizenz control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtRLizenz As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''lblRAnzeige control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents lblRAnzeige As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtRAnzeige control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtRAnzeige As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Datum_1 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Datum_1 As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Berabeiter_1 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Berabeiter_1 As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtRBearbeiter control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtRBearbeiter As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''Lan__Lizenz_2 control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents Lan__Lizenz_2 As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''lblLProfil control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents lblLProfil As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtLLizenz control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtLLizenz As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtPLAnzeigeOhneStand control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtPLAnzeigeOhneStand As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''lblVergleichTyp control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents lblVergleichTyp As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtPBearbeitungsDatum control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtPBearbeitungsDatum As Global.System.Web.UI.WebControls.Label

  '''<summary>
  '''txtBearbeiter control.
  '''</summary>
  '''<remarks>
  '''Auto-generated field.
  '''To modify move field declaration from designer file to code-behind file.
  '''</remarks>
  Protected WithEvents txtBearbeiter As Global.System.Web.UI.WebControls.Label
End Class
