' Saves the currently selected skill profile together with its characteristic list, and reports
' the outcome on the page. On the first request it counts unrated characteristics; if there are
' any, it shows a confirmation panel and waits for btnJa, otherwise it saves at once. Both paths
' end in speichern, which decides between inserting and updating from the object's state. After a
' successful write it clears the change flags and resets the list's sheet and selection. The
' remaining buttons only redirect to neighbouring pages.
Option Strict On
Option Explicit On 

Imports nornetia.Merkmale
Imports nornetia.Profile
Imports nornetia.Hilfsklassen

Public Class faehigkeitSpeichern : Inherits clsMeltenorPage


#Region " Vom Web Form Designer generierter Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Dieser Methodenaufruf ist für den Web Form-Designer erforderlich
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents btnJa As System.Web.UI.WebControls.Button
    Protected WithEvents btnListeAlleFaehigkeiten As System.Web.UI.WebControls.Button
    Protected WithEvents btnZurueckFaehigkeitsmerkmale As System.Web.UI.WebControls.Button
    Protected WithEvents btnZurueckFaehigkeitHauptseite As System.Web.UI.WebControls.Button
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label
    Protected WithEvents lblNichtBeurteilt As System.Web.UI.WebControls.Label
    Protected WithEvents pnlNichtBeurteilt As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlGespeichert As System.Web.UI.WebControls.Panel
    Protected WithEvents cbAuto As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lblFaehigkeitSpeichernOK As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__WollenSieFaehigkeitSpeichern As System.Web.UI.WebControls.Label
    Protected WithEvents Lan__BeurteilungsmodusAufKSetzten As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' validateMe runs before anything else on every request. The check and the automatic save are
    ''' limited to the first request, so the postback from btnJa does not save a second time through
    ''' this path.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
        If IsPostBack = False Then
            Dim i As Integer = sm.MerkmalListe.Liste.anzahlNichtBeurteilt
            If i > 0 Then
                pnlNichtBeurteilt.Visible = True
                ' The count i is passed into the message, so with three unrated characteristics
                ' the panel shows a text built with "3".
                lblNichtBeurteilt.Text = rm.getMeldung("MEsSindXMerkmaleNichtBeurteiltWorden", i.ToString, True)
            Else
                speichern()
            End If
        End If

    End Sub

    Private Sub btnJa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJa.Click
        ' Hides the question before saving so it is not shown next to the result or error message.
        pnlNichtBeurteilt.Visible = False
        speichern()
    End Sub

    ''' <summary>
    ''' Clears any earlier error first; on failure only lblMeldung is set and the success panel
    ''' stays hidden.
    ''' </summary>
    Private Sub speichern()
        lblMeldung.Text = ""
        Try
            Dim f As clsFaehigkeit = sm.FaehigkeitenListe.SelectedItem()
            Dim l As clsLMerkmale = sm.MerkmalListe.Liste

            ' The mode is set on the list before the database call, so the value "K" is part of
            ' what gets written.
            If cbAuto.Checked Then
                l.BmModusSetzen("K")
            End If

            ' The three new states are inserted into the database and appended to the in-memory
            ' list, and they differ only in their message; every other state is updated with save
            ' and is not added again.
            Select Case f.State
                Case clsBaseDbObject.ObjectState.osNew, clsBaseDbObject.ObjectState.osNewModified
                    sm.Benutzer.DB.add(f, l)
                    sm.FaehigkeitenListe.Liste.add(f)
                    lblFaehigkeitSpeichernOK.Text = rm.getMeldung("MFaehigkeitsprofilWurdeAngelegt")
                Case clsBaseDbObject.ObjectState.osNewDupliziert
                    sm.Benutzer.DB.add(f, l)
                    sm.FaehigkeitenListe.Liste.add(f)
                    lblFaehigkeitSpeichernOK.Text = rm.getMeldung("MFaehigkeitsprofilWurdeDupliziert")
                Case Else
                    sm.Benutzer.DB.save(f, l)
                    lblFaehigkeitSpeichernOK.Text = rm.getMeldung("MFaehigkeitsprofilWurdeGespeichert")
            End Select

            pnlGespeichert.Visible = True
            btnListeAlleFaehigkeiten.Visible = True

            ' Runs only when the database call did not throw. It clears the modified flags,
            ' returns to the main sheet and drops the selection.
            l.flagsSetzen(DbObjectFlags.IsNewModified Or DbObjectFlags.IsModified, False)
            l.Bogen = clsLMerkmale.BogenId.biHaupt
            l.selectedID = 0
        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            ' Messages from other exceptions are passed through strToHTMLBR before they are put
            ' into the label.
            lblMeldung.Text = (clsConverter.strToHTMLBR(ex.Message))
        End Try
    End Sub

    Private Sub btnZurueckFaehigkeitsmerkmale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZurueckFaehigkeitsmerkmale.Click
        Response.Redirect("faehigkeitMerkmale.aspx")
    End Sub

    Private Sub btnZurueckFaehigkeitHauptseite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZurueckFaehigkeitHauptseite.Click
        Response.Redirect("faehigkeitDaten.aspx")
    End Sub

    ''' <summary>
    ''' This button becomes visible only after a successful save in speichern.
    ''' </summary>
    Private Sub btnListeAlleFaehigkeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListeAlleFaehigkeiten.Click
        Response.Redirect("faehigkeitenListe.aspx")
    End Sub

End Class
