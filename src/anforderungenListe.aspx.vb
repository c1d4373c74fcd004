Imports nornetia.Hilfsklassen.clsUtilites
Imports nornetia.Hilfsklassen.clsConverter

Public Class anforderungenListe
    Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form Designer erforderlich.
    'Sie kann mit dem Web Form Designer modifiziert werden.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Diese Methode ist für den Web Form Designer erforderlich.
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        InitializeComponent()
    End Sub

#End Region

    Protected UcListe As ucAnforderungenListe
    Protected SuchenAnf As ucSuchenAnf
    Protected SuchenBeisp As ucSuchenBeisp

    Private firma As Profile.clsFirma
    Private anzeige As AnzeigeModus

    ''' <summary>
    ''' Set once per request in Page_Load: alle=1 gives amAlle, alle=2 gives amBeispiel, and
    ''' anything else gives amFirma.
    ''' </summary>
    Private Enum AnzeigeModus
        amAlle
        amBeispiel
        amFirma
    End Enum

    Private Enum Command
        ''' <summary>
        ''' This number is the first part of the cmd parameter, for example cmd=1:42.
        ''' </summary>
        cmFirma = 1
    End Enum


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sm.validateMe(Page)

        '**Bestimmen, ob der Aufruf für alle Beispielrpofile oder nur eine
        '**Firma gelten soll.
        Select Case CType(Request.Item("alle"), Integer)
            Case 1
                '**Es werden alle Anforderungsprofile angezeigt.
                '**Die Ausgewählte Firma wird gelöscht.
                sm.FirmenListe.SelectedItem = Nothing

                '**StackUpdating
                sm.abbruchStack.push(Page, True)
                anzeige = AnzeigeModus.amAlle
            Case 2
                '**Nur die Firma "Beispiele" wird angezeigt.
                '**Gesucht wird nur nach Beispielprofilen.
                sm.FirmenListe.SelectedItem = sm.Benutzer.DB.getBeispielFirma
                ucKontextHilfe.DateiZusatz = "beispiele"

                '**StackUpdating
                sm.abbruchStack.push(Page, True)

                '**Set Suchmaske.
                SuchenAnf.Visible = False
                SuchenBeisp.Visible = True

                anzeige = AnzeigeModus.amBeispiel
            ' A request without alle converts to 0 and lands here, so the company chosen
            ' earlier stays selected.
            Case Else
                '**Es werden die Anforderungsprofil zu einer ausgewählten Firma angezeigt.
                anzeige = AnzeigeModus.amFirma

                '**StackUpdating
                sm.abbruchStack.push(Page)
        End Select
        '**Abbrechen-Button wird nur dann sichtbar geschalten,
        '**wenn von einer anderen Seite aufgerufen wurde.
        btnAbbrechen.Visible = sm.abbruchStack.kannAbbrechen(Me)

        '**Aktuelle Firma bestimmen.
        '**Die aktuelle Firma kann in anForderungenSuchen.aspx oder in firm.aspx ausgeählt werden.
        firma = sm.FirmenListe.SelectedItem

        '**Kommandosteuerung.
        Dim Cmd As String = Request.Item("cmd")
        ' A missing cmd parameter is Nothing, which also compares equal to "" here, so the
        ' list is shown.
        If Not Cmd = "" Then

            ' For cmd=1:42 the parts are "1" and "42"; doCommand reads the command from the
            ' first part and the company ID from the second.
            Dim Cmds As String() = Cmd.Split(":".ToCharArray)
            doCommand(Cmds)
        Else
            seiteAnzeigen()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the list unless this page called itself in company mode, so links and postbacks
    ''' from this page keep the list already loaded.
    ''' </summary>
    Private Sub seiteAnzeigen()
        '**Update der Liste
        If myName.CompareTo(extractSeiteName(Request.ServerVariables.Item("HTTP_REFERER"))) <> 0 _
            Or anzeige <> AnzeigeModus.amFirma Then

            '**Die Firma wurde sich von einer anderen Seite zugewiesen
            '**Aktualiesierung der Liste.

            If anzeige = AnzeigeModus.amBeispiel Then
                '**Profile ohne Firm laden, aber nur lesen.
                sm.AnforderungenListe.beispielProfileLaden(ObjektRecht.orLESEN)
            Else
                sm.AnforderungenListe.aktualisieren(firma)
            End If
        End If

        '**Überprüfen, ob die SuchListe überfüllt ist, in diesem Fall
        '**wird nochmals gesucht, wobei die Suchwünsche des angemeldeten
        '**Benutzers gelten.
        If sm.AnforderungenListe.Liste.Ueberfuellt Then
            ' Example mode repeats the search over example profiles; the other modes search
            ' requirement profiles.
            If anzeige = AnzeigeModus.amBeispiel Then
                sm.SucheMan.suchen(ObjektSuche.SuchTyp.stBeispielProfile, Me.Page, False)
            Else
                sm.SucheMan.suchen(ObjektSuche.SuchTyp.stAnforderung, Me.Page, False)
            End If
            ' Leave without setting the title or filling the list control, so only the new
            ' search result applies.
            Exit Sub
        End If

        '**Titelzeile anzeigen.
        Dim s As String
        If anzeige = AnzeigeModus.amBeispiel Then
            If firma Is Nothing Then
                lblTitelAnforderungsliste.Text = rm.getMeldung("FMBeispielprofilFirmaIstNichtVorhanden", True, Nothing)
            Else
                lblTitelAnforderungsliste.Text = rm.getMeldung("MBeispielprofile", True, Nothing)
            End If
        ElseIf firma Is Nothing Then
            lblTitelAnforderungsliste.Text = rm.getMeldung("MAnforderungsprofile", True, Nothing) & " (<a href='../firmen/firmenListe.aspx'>" & rm.getMeldung("MFirmaWaehlen", True, Nothing) & "</a>)"
        Else
            If Not firma.RechtSehen Then
                ' Response.Redirect ends the request by default, so the title and list below
                ' are not built for a company the user may not see.
                Response.Redirect("../service/loginWelcome.aspx")
            End If
            '**Da sich die Web-Seite selber aufruft, muss bei der Übergabe
            '**der Firmen-Id und des Objekt-Modus eindeutig sein.
            s = " (<a href='" & myName & "?cmd=" & CInt(Command.cmFirma) & ":" _
            & firma.FIID & "'>" & strToHTML(firma.FirmaAbteilung) & "</a>)"
            ' The link calls this page again with cmd=1:FIID, which goToFirma turns into a
            ' jump to the company details.
            lblTitelAnforderungsliste.Text = rm.getMeldung("MAnforderungsprofile", True, Nothing) & s
        End If

        '**Anzeigen.
        UcListe.go(sm.AnforderungenListe.Liste)
    End Sub

    Private Sub doCommand(ByVal Cmd As String())
        Select Case CType(Cmd(0), Command)
            Case Command.cmFirma
                goToFirma(CType(Cmd(1), Integer))
        End Select
    End Sub

    '**Zu einer Firmeninformation springen.
    Private Sub goToFirma(ByVal Id As Integer)
        sm.FirmenListe.SelectedID = Id
        ' The ID may not be in the loaded company list; the company is then read from the
        ' database with read rights.
        If IsNothing(sm.FirmenListe.SelectedItem) Then
            sm.FirmenListe.SelectedItem = sm.Benutzer.DB.getFirma(ObjektRecht.orLESEN, Id)
        End If
        Response.Redirect("../firmen/firma.aspx")
    End Sub

    '/**Abbrechen-Button.
    Private Sub btnAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        AbbrechenBasis()
    End Sub

End Class
