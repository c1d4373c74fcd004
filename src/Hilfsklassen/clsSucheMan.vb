Imports nornetia.ObjektSuche
Imports nornetia.Profile

Namespace Hilfsklassen
Public Class clsSucheMan

    ''' <summary>
    ''' Session object the sub-searches are built from; it also supplies the user's database access
    ''' and the object lists whose selection is saved and restored.
    ''' </summary>
    Private SM As clsSessionMan
    ''' <summary>
    ''' Search currently being edited; set by the page-driven suchen and read by zumSuchReferrer and
    ''' the parameterless suchen.
    ''' </summary>
    Private _LaufendeSuche As clsSuche
    ''' <summary>
    ''' Selection of the matching object list taken when a search starts, put back by
    ''' zumSuchReferrer so returning to the caller shows the same item.
    ''' </summary>
    Private SelectedItemSave As clsBaseDbObject
    ''' <summary>
    ''' Page to return to after searching; empty until the first search starts, and while empty
    ''' zumSuchReferrer does nothing.
    ''' </summary>
    Private SuchReferrer As String
    Public SucheFirma As New clsSucheFirma
    Public _SucheAnf As clsSucheAnforderung
    Public _SucheBeisp As clsSucheBeispielProfile
    Public SucheKlient As New clsSucheKlient
    Public _SucheFae As clsSucheFaehigkeit
    Public _SucheVer As clsSucheVergleich
    Public _TemporaereErgebnisse As New clsLBaseDBObject
    ''' <summary>
    ''' Created on first use because the constructor needs the session and loads the feature list
    ''' from the database; SucheBeisp, SucheFae and SucheVer work the same way.
    ''' </summary>
    Public ReadOnly Property SucheAnf() As clsSucheAnforderung
        Get
            If IsNothing(_SucheAnf) Then
                _SucheAnf = New clsSucheAnforderung(SM)
            End If
            Return _SucheAnf
        End Get
    End Property
    Public ReadOnly Property SucheBeisp() As clsSucheBeispielProfile
        Get
            If IsNothing(_SucheBeisp) Then
                _SucheBeisp = New clsSucheBeispielProfile(SM)
            End If
            Return _SucheBeisp
        End Get
    End Property
    Public ReadOnly Property SucheFae() As clsSucheFaehigkeit
        Get
            If IsNothing(_SucheFae) Then
                _SucheFae = New clsSucheFaehigkeit(SM)
            End If
            Return _SucheFae
        End Get
    End Property
    Public ReadOnly Property SucheVer() As clsSucheVergleich
        Get
            If IsNothing(_SucheVer) Then
                _SucheVer = New clsSucheVergleich(SM)
            End If
            Return _SucheVer
        End Get
    End Property

    ''' <summary>
    ''' The setter is private so only the search runs replace the result list; callers get it
    ''' read-only through TemporaereErgebnisse.
    ''' </summary>
    Private Property TempErgebnisse() As clsLBaseDBObject
        Get
            Return _TemporaereErgebnisse
        End Get
        Set(ByVal Value As clsLBaseDBObject)
            _TemporaereErgebnisse = Value
        End Set
    End Property
    Public ReadOnly Property TemporaereErgebnisse() As clsLBaseDBObject
        Get
            Return TempErgebnisse
        End Get
    End Property

    ''' <summary>
    ''' Starts a search from a page: records that page, selects and prepares the search for STyp,
    ''' reloads earlier results, then redirects to the search page. With Auswahl the previously
    ''' chosen IDs are reloaded, otherwise the last hit IDs; objects are read with read rights, and
    ''' nothing is loaded when that list is empty.
    ''' </summary>
    Public Sub suchen(ByVal STyp As SuchTyp, ByVal aSuchReferrer As Web.UI.Page, ByVal Auswahl As Boolean)
        SuchReferrer = clsUtilites.getFullSeiteName(aSuchReferrer)
        ' Cleared first so a type whose ID list is empty leaves no results from an earlier search
        ' behind.
        TemporaereErgebnisse.Clear()
        Select Case STyp
            Case SuchTyp.stFirma
                _LaufendeSuche = SucheFirma
                SelectedItemSave = SM.FirmenListe.SelectedItem
                If Auswahl Then
                    If _LaufendeSuche.IsAusgewaehlt Then
                        TempErgebnisse = SM.Benutzer.DB.getLFirmen(ObjektRecht.orLESEN, _LaufendeSuche.IDs.ToArray, "")
                    End If
                Else
                    If _LaufendeSuche.IsTempErgebnisse Then
                        TempErgebnisse = SM.Benutzer.DB.getLFirmen(ObjektRecht.orLESEN, _LaufendeSuche.TempIDs.ToArray, "")
                    End If
                End If
            Case SuchTyp.stAnforderung
                _LaufendeSuche = SucheAnf
                SelectedItemSave = SM.AnforderungenListe.SelectedItem
                If Auswahl Then
                    If _LaufendeSuche.IsAusgewaehlt Then
                        TempErgebnisse = SM.Benutzer.DB.getLAnforderungen(ObjektRecht.orLESEN, Nothing, _LaufendeSuche.IDs.ToArray, "")
                    End If
                Else
                    If _LaufendeSuche.IsTempErgebnisse Then
                        TempErgebnisse = SM.Benutzer.DB.getLAnforderungen(ObjektRecht.orLESEN, Nothing, _LaufendeSuche.TempIDs.ToArray, "")
                    End If
                End If
            Case SuchTyp.stBeispielProfile
                ' Example profiles return with the query "?alle=2"; because of this "?", a cancel
                ' later appends "&cancel=1" rather than "?cancel=1".
                SuchReferrer &= "?alle=2"
                _LaufendeSuche = SucheBeisp
                SelectedItemSave = SM.AnforderungenListe.SelectedItem
                If Auswahl Then
                    If _LaufendeSuche.IsAusgewaehlt Then
                        ' Same requirement lookup as for stAnforderung, but restricted to the
                        ' object returned by getBeispielFirma instead of Nothing.
                        TempErgebnisse = SM.Benutzer.DB.getLAnforderungen(ObjektRecht.orLESEN, SM.Benutzer.DB.getBeispielFirma, _LaufendeSuche.IDs.ToArray, "")
                    End If
                Else
                    If _LaufendeSuche.IsTempErgebnisse Then
                        TempErgebnisse = SM.Benutzer.DB.getLAnforderungen(ObjektRecht.orLESEN, SM.Benutzer.DB.getBeispielFirma, _LaufendeSuche.TempIDs.ToArray, "")
                    End If
                End If
            Case SuchTyp.stKlient
                _LaufendeSuche = SucheKlient
                SelectedItemSave = SM.KlientenListe.SelectedItem
                If Auswahl Then
                    If _LaufendeSuche.IsAusgewaehlt Then
                        TempErgebnisse = SM.Benutzer.DB.getLKlienten(ObjektRecht.orLESEN, _LaufendeSuche.IDs.ToArray, "")
                    End If
                Else
                    If _LaufendeSuche.IsTempErgebnisse Then
                        TempErgebnisse = SM.Benutzer.DB.getLKlienten(ObjektRecht.orLESEN, _LaufendeSuche.TempIDs.ToArray, "")
                    End If
                End If
            Case SuchTyp.stFaehigkeit
                _LaufendeSuche = SucheFae
                SelectedItemSave = SM.FaehigkeitenListe.SelectedItem
                If Auswahl Then
                    If _LaufendeSuche.IsAusgewaehlt Then
                        TempErgebnisse = SM.Benutzer.DB.getLFaehigkeiten(ObjektRecht.orLESEN, Nothing, _LaufendeSuche.IDs.ToArray, "")
                    End If
                Else
                    If _LaufendeSuche.IsTempErgebnisse Then
                        TempErgebnisse = SM.Benutzer.DB.getLFaehigkeiten(ObjektRecht.orLESEN, Nothing, _LaufendeSuche.TempIDs.ToArray, "")
                    End If
                End If
            Case SuchTyp.stVergleich
                _LaufendeSuche = SucheVer
                SelectedItemSave = SM.VergleichListe.SelectedItem
                If Auswahl Then
                    If _LaufendeSuche.IsAusgewaehlt Then
                        TempErgebnisse = SM.Benutzer.DB.getLVergleiche(ObjektRecht.orLESEN, _LaufendeSuche.IDs.ToArray, "", clsVergleich.pvTyp.pvtNone)
                    End If
                Else
                    If _LaufendeSuche.IsTempErgebnisse Then
                        TempErgebnisse = SM.Benutzer.DB.getLVergleiche(ObjektRecht.orLESEN, _LaufendeSuche.TempIDs.ToArray, "", clsVergleich.pvTyp.pvtNone)
                    End If
                End If
        End Select
        ' Marks the search as not yet run, so the parameterless suchen must be called before
        ' TempIDs reflect the current criteria.
        LaufendeSuche.IsGesucht = False
        ' Criteria are loaded from the database only when the search has none yet, so criteria
        ' edited earlier in the session are kept.
        If LaufendeSuche.Count < 1 Then
            SM.Benutzer.DB.getSuchKriterien(LaufendeSuche)
        End If
        ' Only the requirement, capability and comparison searches get their feature list reloaded
        ' here; firm, client and example-profile searches keep theirs.
        Select Case LaufendeSuche.Typ
            Case SuchTyp.stAnforderung, SuchTyp.stFaehigkeit, SuchTyp.stVergleich
                LaufendeSuche.SuchProfil.MerkmalListe = SM.Benutzer.DB.getLMerkmale(SM.SucheMan.LaufendeSuche.SuchProfil)
            Case Else
        End Select
        ' Response.Redirect(url) ends the current response, so no code after a call to suchen runs
        ' in this request.
        aSuchReferrer.Response.Redirect("../suche/suche.aspx")
    End Sub

    ''' <summary>
    ''' Returns from the search page to the page recorded by suchen, first restoring the list
    ''' selection saved there. With cancel a flag is added to the query, e.g. "page.aspx" becomes
    ''' "page.aspx?cancel=1" and "page.aspx?alle=2" becomes "page.aspx?alle=2&amp;cancel=1".
    ''' </summary>
    Public Sub zumSuchReferrer(ByVal SuchSeite As Web.UI.Page, Optional ByVal cancel As Boolean = False)
        If SuchReferrer <> "" Then
            Select Case LaufendeSuche.Typ
                Case SuchTyp.stFirma
                    SM.FirmenListe.SelectedItem = SelectedItemSave
                ' Example-profile searches saved their selection from the requirement list, so
                ' they restore into it too.
                Case SuchTyp.stAnforderung, SuchTyp.stBeispielProfile
                    SM.AnforderungenListe.SelectedItem = SelectedItemSave
                Case SuchTyp.stKlient
                    SM.KlientenListe.SelectedItem = SelectedItemSave
                Case SuchTyp.stFaehigkeit
                    SM.FaehigkeitenListe.SelectedItem = SelectedItemSave
                Case SuchTyp.stVergleich
                    SM.VergleichListe.SelectedItem = SelectedItemSave
            End Select
            If cancel Then
                ' Checks for an existing query string to choose the separator; a "?" at position 0
                ' would not count.
                If SuchReferrer.IndexOf("?") > 0 Then
                    SuchSeite.Response.Redirect(SuchReferrer & "&cancel=1")
                Else
                    SuchSeite.Response.Redirect(SuchReferrer & "?cancel=1")
                End If
            Else
                SuchSeite.Response.Redirect(SuchReferrer)
            End If
        End If
    End Sub

    Public ReadOnly Property LaufendeSuche() As clsSuche
        Get
            Return _LaufendeSuche
        End Get
    End Property

    Public Sub New(ByVal aSm As clsSessionMan)
        MyBase.New()
        SM = aSm
        ' Starting with the firm search means LaufendeSuche is set before the first call to
        ' suchen.
        _LaufendeSuche = SucheFirma
    End Sub

    ''' <summary>
    ''' Sucht mit den Kriterien der laufenden Suche in der Datenbank, prueft jeden Treffer gegen
    ''' die Merkmalswerte (erweiterte Suche) und legt die Treffer in den temporaeren Ergebnissen
    ''' ab. Liefert die Anzahl der Treffer.
    ''' </summary>
    Public Function suchen() As Integer
        Dim o As clsBaseDbObject
        ' The database query applies the SQL criteria; the loop below then filters each hit
        ' through ergebnisPruefen.
        TempErgebnisse = SM.Benutzer.DB.suchen(LaufendeSuche)
        LaufendeSuche.TempIDs.Clear()
        ' Runs backwards so RemoveAt does not shift rows not yet visited, and Insert(0) keeps
        ' TempIDs in result order. Example: hits 5, 7, 9 where 7 fails leave TempIDs "5", "9" and
        ' a count of two.
        For i As Integer = TempErgebnisse.Count - 1 To 0 Step -1
            o = TempErgebnisse.GetByIndex(i)
            If LaufendeSuche.ergebnisPruefen(SM.Benutzer.DB, o) Then
                LaufendeSuche.TempIDs.Insert(0, o.ID.ToString)
            Else
                TempErgebnisse.RemoveAt(i)
            End If
        Next
        ' Marks the search as run; the page-driven suchen resets this when a new search starts.
        LaufendeSuche.IsGesucht = True
        Return TempErgebnisse.Count
    End Function
End Class
End Namespace
