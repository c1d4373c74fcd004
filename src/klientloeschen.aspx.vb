Option Strict Off
Option Explicit On
Imports nornetia.Hilfsklassen
Public Class klientLoeschen
    Inherits nornetia.clsMeltenorPage
    Protected WithEvents btnJa As System.Web.UI.WebControls.Button
    Protected WithEvents btnNein As System.Web.UI.WebControls.Button
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label


    Protected WithEvents pnlgeloescht As System.Web.UI.WebControls.Panel
#Region " Vom Web Form Designer generierter Code "

    'Dieser Aufruf ist für den Web Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Der Web Form-Designer verlangt diesen Methodenaufruf
        'Das Bearbeiten ist mit dem Web Form-Designer nicht möglich.
        InitializeComponent()
    End Sub

#End Region
    Protected WithEvents pnlLoeschen As System.Web.UI.WebControls.Panel
    Protected WithEvents Lan__UeberschriftKlientLoeschen As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Klientloeschentext As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__Navigation As System.Web.UI.WebControls.Label
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)


        ' Panels are set up only on the first request, so a postback does not overwrite the state
        ' that btnJa_Click set.
        If Not IsPostBack Then
            Me.pnlLoeschen.Visible = True
            Me.Lan__Navigation.Visible = False
            Me.Lan__Klientloeschentext.Visible = True
        End If


    End Sub

    Private Sub btnJa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJa.Click
        Try
            ' Folders are deleted first, then the database row, then the list entry. Folders are
            ' only deleted when sm.Ordnerverwaltung exists. An exception in any step skips the
            ' remaining ones.
            If Not sm.Ordnerverwaltung Is Nothing Then
                ' wenn der Ordnerbaum vorhanden ist, also der Benutzer hat seine Seiten geöffnet
                ' beim Löschen des Klienten müssen auch alle Ordner des Klienten gelöscht werden
                sm.Ordnerverwaltung.Ordnerverwaltung.deleteObjekt(sm.KlientenListe.SelectedItem.ID)
            End If

            ' löschen aus DB
            sm.Benutzer.DB.delete(sm.KlientenListe.SelectedItem)

            ' löschen aus der Liste
            sm.KlientenListe.Liste.Remove(sm.KlientenListe.SelectedItem.ID)

            ' waren alle erfolgreich - dann Nachricht anzeigen und den OK-Button
            lblMeldung.Text = rm.getMeldung("MKlientWurdeGeloescht", True, Nothing)
            ' These lines run only when all three deletions finished without an exception. They
            ' hide the confirmation and show navigation instead.
            Me.Lan__Navigation.Visible = True
            Me.Lan__Klientloeschentext.Visible = False
            Me.pnlLoeschen.Visible = False
        Catch ex As clsMeltenorException
            ' Application exceptions get their message from rm. Any other exception shows its raw
            ' message, converted by strToHTMLBR.
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex2 As Exception
            ' irgendein anderer undefinierter Fehler aufgetreten
            lblMeldung.Text = clsConverter.strToHTMLBR(ex2.Message)
        End Try
    End Sub

    Private Sub btnNein_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNein.Click
        ' This needs sm.KlientenListe.SelectedItem to still be set, because its KID picks the
        ' client page to return to.
        Me.Response.Redirect("klient.aspx?kid=" & sm.KlientenListe.SelectedItem.KID.ToString)
    End Sub

End Class
