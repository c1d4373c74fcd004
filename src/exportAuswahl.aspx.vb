' Lets a user pick which kind of object to export and passes that choice on to the object
' selection page. On each load, the session is validated and the example-profile row is shown or
' hidden. When the request carries an auswahl value, the matching object type is stored in
' sm.ObjektWaehlen, the export state in sm.Export is reset, and the browser is redirected to
' objektWaehlen.aspx in export mode.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports jro
Imports nornetia.Hilfsklassen.clsUtilites


Public Class exportAuswahl
    Inherits clsMeltenorPage


#Region " Vom Web Form Designer generierter Code "

    '''<summary>
    '''InitializeComponent - Initialisierungen für den Designer nicht zu bearbeiten
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist für den ASP.NET Web Form-Designer erforderlich.
        'Bitte nicht mit dem Code-Editor bearbeiten.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Einstellungen übernehmen
        sm.validateMe(Me)

        ' Row visibility is set before the auswahl check, so it is applied on every load,
        ' including loads that end in a redirect.
        AnzeigeFormatieren()

        Dim typ As String
        typ = Request.Item("auswahl")
        ' A missing or empty auswahl leaves the page shown for choosing. Any non-empty value, even
        ' one matching no case, still resets the export state and redirects, and keeps whatever
        ' type sm.ObjektWaehlen already held.
        If typ <> "" Then
            Select Case typ
                Case "firmen"
                    sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTFirma
                    sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTFirma
                Case "anforderungen"
                    sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTAnforderung
                    sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTAnforderung
                Case "beispielprofile"
                    sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTBeispielprofil
                    sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTBeispielprofil
                Case "beispielprofilevorschlag"
                    sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTBeispielprofilVorschlag
                    sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTBeispielprofilVorschlag
                Case "klienten"
                    sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTKlient
                    sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTKlient
                Case "faehigkeiten"
                    sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTFaehigkeit
                    sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTFaehigkeit
                Case "vergleich"
                    sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTVergleich
                    sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTVergleich
                Case "kombination"
                    sm.ObjektWaehlen.ObjektAuswahl = meltenorObjektTyp.meltenorOTKombination
                    ' Kombination is the only case where aktuelleAuswahlTyp differs from
                    ' ObjektAuswahl; it is set to meltenorOTUnbekannt.
                    sm.ObjektWaehlen.aktuelleAuswahlTyp = meltenorObjektTyp.meltenorOTUnbekannt
            End Select
            ' The export state is reset each time a type is chosen, so a table left from an
            ' earlier export is not carried over.
            sm.Export.DataTableBenutzer = Nothing
            sm.Export.autoaktivierung = True
            ' Response.Redirect with a single argument ends the current response, so no code after
            ' it runs.
            Response.Redirect("objektWaehlen.aspx?Typ=EXPORT")
        End If
    End Sub

    Private Sub AnzeigeFormatieren()
        Dim UserList As String

        'welcher Benutzer kann Beispielprofile exportieren?
        UserList = System.Configuration.ConfigurationSettings.AppSettings("BenutzerExportBeispielprofile")
        ' The row is visible only when compStrLCase returns True for the
        ' BenutzerExportBeispielprofile setting and the session's BenutzerID; otherwise it is
        ' hidden.
        If compStrLCase(UserList, sm.Benutzer.BenutzerID) Then
            ReiheBeispielprofile.Visible = True
        Else
            ReiheBeispielprofile.Visible = False
        End If
    End Sub
End Class
