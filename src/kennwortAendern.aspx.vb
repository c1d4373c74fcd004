Imports nornetia.Hilfsklassen

''' <summary>
''' Kennwort ändern (Menü Service): der angemeldete Benutzer gibt sein altes und zweimal das neue
''' Kennwort ein; die Prüfung und das Speichern macht loginAendern des Datenbankadapters.
''' </summary>
Public Class kennwortAendern
    Inherits clsMeltenorPage

    Protected WithEvents btnAendern As System.Web.UI.WebControls.Button
    Protected WithEvents txtKennwortAlt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtKennwort1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtKennwort2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMeldung As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Me)
    End Sub

    Private Sub btnAendern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAendern.Click
        Try
            ' Both new-password fields must be filled. The old password is not checked here; it
            ' goes unchanged to loginAendern.
            If txtKennwort1.Text = "" Or txtKennwort2.Text = "" Then
                Throw New clsMeltenorException("FMKennwortFehlt")
            End If
            If txtKennwort1.Text <> txtKennwort2.Text Then
                Throw New clsMeltenorException("FMKennwortbestaetigungfehlgeschlagen")
            End If
            ' The new password is passed first, then the old one.
            sm.Benutzer.DB.loginAendern(txtKennwort1.Text, txtKennwortAlt.Text)
            ' The success text appears only when loginAendern returns without throwing.
            lblMeldung.Text = rm.getMeldung("MDatenWurdenGespeichert", True, Nothing)
        Catch ex As clsMeltenorException
            lblMeldung.Text = rm.getMeldung(ex)
        Catch ex As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(ex.Message)
        End Try
    End Sub
End Class
