Option Strict Off
Option Explicit On

Imports nornetia.Profile
Imports nornetia.Hilfsklassen.clsConverter
Imports System.Data.SqlClient

Namespace Datenbank
Partial Public Class clsDBAdapterSQL2000
    Inherits clsDbAdapter
#Region "Klientenliste abrufen"
    ''' <summary>
    ''' Builds the client list for the current user. It picks the owner view or the selection view
    ''' by right, narrows the rows by IDs and an extra condition, and turns each row into a
    ''' clsKlient keyed by KID. Unfiltered calls are capped by LieferungGrenze.
    ''' </summary>
    Public Overrides Function getLKlienten(ByVal recht As ObjektRecht, ByVal KIDs As System.Array, ByVal WhereClause As String) As clsLKlienten
        Dim myK As clsKlient
        Dim ds As New DataTable
        Dim KIDString As String
        Dim sql As String
        Dim i As Integer
        Dim LK As clsLKlienten
        Try
            ' holt Klienten, für die Benutzer Besitzer ist
            If recht = ObjektRecht.orBESITZER Then
                ' Both views are filtered by the current user's BID, so only rows tied to that
                ' user come back. orBESITZER uses the owner view; every other right uses the
                ' selection view.
                sql = "SELECT * FROM KlientenVOwner K  WHERE BID=" & Benutzer.BID
            Else
                sql = "SELECT * FROM KlientenVSel K  WHERE BID=" & Benutzer.BID
            End If
            ' jetzt können noch ein paar Suchkriterien hinzukommen
            If IsNothing(KIDs) = False Then
                ' GetUpperBound(0) is the last index. 0 means one ID and gives "=", and anything
                ' above means several IDs and gives IN(...). An empty array gives -1 and matches
                ' neither branch. KIDString then stays Nothing, which VB compares equal to "", so
                ' no ID condition is added.
                i = KIDs.GetUpperBound(0)
                If i = 0 Then
                    KIDString = " AND k.KID=" & IdListe(KIDs)
                ElseIf i > 0 Then
                    KIDString = " AND k.KID IN(" & IdListe(KIDs) & ")"
                End If
                If KIDString <> "" Then sql &= KIDString
            End If
            ' The extra condition is appended as it is after AND, so it must be a complete SQL
            ' predicate that may use the alias K.
            If WhereClause <> "" Then sql &= " AND " & WhereClause
            LK = New clsLKlienten
            Dim myDA As New SqlDataAdapter
            myDA.SelectCommand = New SqlCommand(sql, Me.Conn)
            myDA.Fill(ds)
            ' wegen der Übersicht kann der Client nur max. N Klienten anzeigen und verarbeiten
            If IsNothing(KIDs) And WhereClause = "" Then
                If ds.Rows.Count > LieferungGrenze Then
                    LK.Ueberfuellt = True

                    Return LK

                End If
            End If
            ' bequeme Zuweisung mögich
            Const AnzFaehigkeiten As String = "select dbo.AnzahlFaehigkeiten("
            ' One command object is reused for every row and only its text changes. This gives one
            ' extra scalar round trip per client for the skill count.
            Dim tmpSQ2 As New SqlCommand("", Me.conn)
            tmpSQ2.CommandType = CommandType.Text
            For Each dr As DataRow In ds.Rows
                myK = New clsKlient(Benutzer)
                ' Objects are filled while in osLoad and switched to osNotModified at the end, so
                ' a freshly loaded client is marked unchanged.
                myK.State = clsBaseDbObject.ObjectState.osLoad
                With dr
                    myK.KID = .Item("KID")
                    myK.Anrede = nz(.Item("Anrede"), "").ToString
                    myK.Titel = nz(.Item("Titel"), "").ToString
                    myK.Zuname = nz(.Item("Zuname"), "").ToString
                    myK.Vorname = nz(.Item("Vorname"), "").ToString
                    myK.Geburtsdatum = objektToDate(nz(.Item("Geburtsdatum")))
                    ' Strips a decimal part written as ",00", e.g. "50,00" becomes "50". Other
                    ' decimals such as "50,50" stay as they are.
                    myK.GDB_Behinderung = nz(.Item("GDB_Behinderung"), "").ToString.Replace(",00", "")
                    myK.Schwerbehindert = nz(.Item("Schwerbehindert"))
                    myK.Strasse = nz(.Item("Strasse"), "").ToString
                    myK.NPlz = nz(.Item("NPlz"), "").ToString
                    myK.PLZ = nz(.Item("Plz"), "").ToString
                    myK.Ort = nz(.Item("Ort"), "").ToString
                    myK.Telefon = nz(.Item("Telefon"), "").ToString
                    myK.Familienstand = nz(.Item("Familienstand"), "").ToString
                    myK.AnzahlKinder = nz(.Item("AnzahlKinder"))
                    myK.Taetigkeit = nz(.Item("Taetigkeit"), "").ToString
                    myK.Status = nz(.Item("Status"))
                    myK.Arbeitsunfaehig = nz(.Item("Arbeitsunfaehig"))
                    myK.Arzt = nz(.Item("Arzt"), "").ToString
                    myK.ICD_Diagnose = nz(.Item("ICD_Diagnose"), "").ToString
                    myK.Hauptdiagnose = nz(.Item("Hauptdiagnose"), "").ToString
                    myK.Diagnose = nz(.Item("Diagnose"), "").ToString
                    myK.RehaMassnahmen = nz(.Item("RehaMassnahmen"), "").ToString
                    myK.Berufsanamnese = nz(.Item("Berufsanamnese"), "").ToString
                    myK.Bemerkung = nz(.Item("Bemerkung"), "").ToString
                    myK.ErstelltVon = nz(.Item("ErstelltVon"), "").ToString
                    myK.ErstelltAm = objektToDate(nz(.Item("ErstelltAm")))
                    myK.Stand = objektToDate(nz(.Item("Stand")))
                    myK.Rechte = .Item("Recht")
                    ' KID comes from the loaded row, so the call is built from that value, e.g.
                    ' KID 42 gives "select dbo.AnzahlFaehigkeiten(42)".
                    tmpSQ2.CommandText = AnzFaehigkeiten & myK.KID & ")"
                    myK.AnzFaehigkeiten = tmpSQ2.ExecuteScalar
                    myK.LizenzMELTENOR = nz(.Item("LizenzMELTENOR"), "").ToString
                    myK.GeaendertVon = nz(.Item("GeaendertVon"), "").ToString
                    myK.GeaendertAm = objektToDate(nz(.Item("GeaendertAm")))
                    myK.State = clsBaseDbObject.ObjectState.osNotModified
                End With
                LK.add(myK.KID, myK)
            Next
        Finally
            ' dispose() sits in Finally, so it runs after success, after an exception and after
            ' the early Return.
            dispose()
        End Try
        Return LK

    End Function
#End Region

#Region "Anforderungen abrufen"
    ''' <summary>
    ''' Loads requirements in one of two ways. Without a condition it reads full rows straight from
    ''' the owner or selection view. With a condition it first collects matching AIDs through a
    ''' join, then calls itself with those AIDs and an empty condition to load the full rows.
    ''' </summary>
    Public Overrides Function getLAnforderungen(ByVal recht As ObjektRecht, ByVal Firma As clsFirma, ByVal AIDs As Array, ByVal WhereClause As String) As clsLAnforderungen
        Dim sql As String
        Dim ds As New DataTable
        Dim AIDString As String
        Dim i As Integer
        Dim LA As New clsLAnforderungen
        Dim MA As clsAnforderung
        Try
            If WhereClause <> "" Then
                sql = "SELECT a.AID "
                ' This first phase joins requirements, their features and firms so the condition
                ' can refer to columns of A, M or fi. It selects only the AID.
                sql &= " FROM AnforderungenVSel A, MerkmaleAnfVsel M, FirmenVSel fi "
                sql &= " WHERE a.AID = m.AID "
                sql &= "   AND a.FIID = fi.FIID"
                ' When darfSehen reports that the right is not enough for viewing, rows are
                ' restricted to those whose Recht equals the requested right. Otherwise no rights
                ' filter and no BID filter is applied in this phase.
                If clsBaseDbObject.darfSehen(recht) = False Then
                    ' hier MUSS die Recht für die demo-Anforderungen stimmen!
                    sql &= " AND a.Recht=" & recht
                End If

            Else
                ' holt Anforderungen für alle erlaubten Firmen
                Select Case recht
                    Case ObjektRecht.orBESITZER
                        sql = "SELECT A.* FROM AnforderungenVOwner  A  WHERE BID=" & Benutzer.BID
                    Case Else
                        sql = "SELECT A.* FROM AnforderungenVSel  A  WHERE BID=" & Benutzer.BID
                End Select
            End If
            If IsNothing(Firma) = False Then
                sql = sql & " AND a.FIID=" & Firma.FIID
            Else
                ' Without a firm, rows with FIID 0 are excluded.
                sql &= " AND a.FIID <> 0"
            End If
            If IsNothing(AIDs) = False Then
                i = AIDs.GetUpperBound(0)
                If i = 0 Then
                    AIDString = " AND a.AID=" & IdListe(AIDs)
                ElseIf i > 0 Then
                    AIDString = " AND a.AID IN(" & IdListe(AIDs) & ")"
                End If
                If AIDString <> "" Then sql &= AIDString
            End If
            If WhereClause <> "" Then
                ' The join yields one row per matching feature, so GROUP BY collapses them to one
                ' row per AID. Without a condition the rows are sorted by FIID, and the firm reuse
                ' below depends on that order.
                sql &= " AND " & WhereClause & " GROUP BY a.AID"
            Else
                sql &= " ORDER BY a.FIID"
            End If
            Dim myDA As New SqlDataAdapter
            myDA.SelectCommand = New SqlCommand(sql, Me.Conn)
            myDA.Fill(ds)
            ' wegen der Übersicht kann der Client nur max. N Anforderungen anzeigen und verarbeiten
            If IsNothing(AIDs) And WhereClause = "" Then
                If ds.Rows.Count > LieferungGrenze Then
                    LA.Ueberfuellt = True

                    Return LA

                End If
            End If
            ' jetzt geht es erst richtig los
            With ds
                If WhereClause <> "" Then
                    ' komplizierte Verarbeitung, die etwas Zeit kostet 
                    ' also brauchen wir jetzt die AIDS:
                    AIDs = Array.CreateInstance(GetType(String), .Rows.Count)
                    i = 0
                    For Each dr As DataRow In .Rows
                        AIDs.SetValue(dr.Item(0).ToString, i)
                        i += 1
                    Next
                    ' When nothing matched, no recursive call is made and the still empty list is
                    ' returned.
                    If i > 0 Then
                        ' The recursive call takes the normal path through the BID-filtered view.
                        ' Its LieferungGrenze check is skipped because AIDs is now set.
                        Return getLAnforderungen(recht, Firma, AIDs, "")
                    End If
                Else
                    For Each dr As DataRow In .Rows
                        With dr
                            ' Because rows are ordered by FIID, consecutive requirements of the
                            ' same firm share one clsFirma, and getFirma is only called when the
                            ' FIID changes. The Firma parameter is overwritten here, so after the
                            ' first row it no longer holds the caller's value.
                            If IsNothing(Firma) Then
                                Firma = getFirma(ObjektRecht.orLESEN, .Item("FIID"))
                            Else
                                If Firma.FIID <> CInt(.Item("FIID")) Then
                                    Firma = getFirma(ObjektRecht.orLESEN, .Item("FIID"))
                                End If
                            End If

                            ' A row whose firm cannot be loaded is skipped and not added to the
                            ' list.
                            If Firma Is Nothing = False Then
                                MA = New clsAnforderung(Firma)
                                MA.State = clsBaseDbObject.ObjectState.osLoad
                                MA.ID = .Item("AID")
                                MA.FirmaAbteilung = nz(.Item("FirmaAbteilung"), "").ToString
                                MA.Branche = nz(.Item("Branche"), "").ToString
                                MA.BrancheDetail = nz(.Item("BrancheDetail"), "").ToString
                                MA.Betriebsgroesse = nz(.Item("Betriebsgroesse"), "").ToString
                                MA.Ansprechpartner = nz(.Item("Ansprechpartner"), "").ToString
                                MA.Telefon = nz(.Item("Telefon"), "").ToString
                                MA.Taetigkeit = nz(.Item("Taetigkeit"), "").ToString

                                MA.Beruf = nz(.Item("Beruf"), "").ToString
                                MA.Fachrichtung = nz(.Item("Fachrichtung"), "").ToString
                                MA.Arbeitsaufgabe = nz(.Item("Arbeitsaufgabe"), "").ToString
                                MA.Arbeitsorte = nz(.Item("Arbeitsorte"), "").ToString
                                MA.Arbeitsmarkt = nz(.Item("Arbeitsmarkt"), "").ToString
                                MA.EinzelneAufgaben = nz(.Item("EinzelneAufgaben"), "").ToString
                                MA.NotwendigeQualifikationen = nz(.Item("NotwendigeQualifikationen"), "").ToString
                                MA.NotQualDetail = nz(.Item("NotQualDetail"), "").ToString
                                MA.FormaleQualifikationen = nz(.Item("FormaleQualifikationen"), "").ToString
                                MA.LohnGehalt = nz(.Item("LohnGehalt"), "").ToString
                                MA.Arbeitsmittel = nz(.Item("Arbeitsmittel"), "").ToString

                                MA.Bemerkung = nz(.Item("Bemerkung"), "").ToString
                                MA.BemerkungDatenerhebung = nz(.Item("BemerkungDatenerhebung"), "").ToString
                                MA.Stand = objektToDate(nz(.Item("Stand")))
                                MA.ErstelltAm = objektToDate(nz(.Item("ErstelltAm")))
                                MA.ErstelltVon = nz(.Item("ErstelltVon"), "").ToString
                                MA.Rechte = .Item("Recht")
                                MA.LizenzMELTENOR = nz(.Item("LizenzMELTENOR"), "").ToString
                                MA.GeaendertVon = nz(.Item("GeaendertVon"), "").ToString
                                MA.GeaendertAm = objektToDate(nz(.Item("GeaendertAm")))
                                MA.State = clsBaseDbObject.ObjectState.osNotModified
                                LA.add(MA.ID, MA)
                            End If
                        End With
                    Next
                End If
            End With
        Finally
            dispose()
        End Try
        Return LA

    End Function
#End Region

#Region "Firmenliste abrufen"
    ''' <summary>
    ''' Builds the firm list for the current user the same way as the client list. The view is
    ''' chosen by right, with optional IDs and an extra condition, a cap on unfiltered calls, and
    ''' one scalar query per firm for its number of requirements.
    ''' </summary>
    Public Overrides Function getLFirmen(ByVal Recht As ObjektRecht, ByVal FIIDs As Array, ByVal WhereClause As String) As clsLFirmen
        Dim sql As String
        Dim ds As New DataTable
        Dim FIIDString As String
        Dim anzFil As Integer
        Dim LF As clsLFirmen
        Dim FI As clsFirma
        'Liste von Firmen wird aufgebaut
        Try
            If Recht = ObjektRecht.orBESITZER Then
                sql = "SELECT * FROM FirmenVOwner Fi WHERE BID=" & Benutzer.BID
            Else
                sql = "SELECT * FROM FirmenVSel Fi WHERE BID=" & Benutzer.BID
            End If
            If IsNothing(FIIDs) = False Then
                anzFil = FIIDs.GetUpperBound(0)
                If anzFil = 0 Then
                    FIIDString = " AND fi.FIID=" & IdListe(FIIDs)
                ElseIf anzFil > 0 Then
                    FIIDString = " AND fi.FIID in(" & IdListe(FIIDs) & ")"
                End If
            Else
                ' Without IDs only positive FIIDs are listed, so FIID 0 is left out here as it is
                ' in the requirement query.
                FIIDString = " AND fi.FIID > 0 "
            End If

            If FIIDString <> "" Then sql &= FIIDString
            ' As with clients, the condition is appended as it is and may use the alias Fi.
            If WhereClause <> "" Then sql = sql & " AND " & WhereClause


            LF = New clsLFirmen
            Dim myDA As New SqlDataAdapter
            myDA.SelectCommand = New SqlCommand(sql, Me.Conn)
            myDA.Fill(ds)


            ' wegen der Übersicht kann der Client nur max. N Firmen anzeigen und verarbeiten
            If IsNothing(FIIDs) And WhereClause = "" Then
                If ds.Rows.Count > LieferungGrenze Then
                    LF.Ueberfuellt = True

                    Return LF

                End If
            End If
            ' bequeme Zuweisung mögich


            Dim tmpSQ2 As New SqlCommand("", Me.conn)
            tmpSQ2.CommandType = CommandType.Text

            For Each dr As DataRow In ds.Rows
                FI = New clsFirma(Benutzer)
                FI.State = clsBaseDbObject.ObjectState.osLoad
                With dr
                    FI.FIID = .Item("FIID")
                    FI.FirmaAbteilung = nz(.Item("FirmaAbteilung"), "").ToString
                    FI.Strasse = nz(.Item("Strasse"), "").ToString
                    FI.NPlz = nz(.Item("NPlz"), "").ToString
                    FI.PLZ = nz(.Item("Plz"), "").ToString
                    FI.Ort = nz(.Item("Ort"), "").ToString
                    FI.Telefon = nz(.Item("Telefon"), "").ToString
                    FI.Branche = nz(.Item("Branche"), "").ToString
                    FI.BrancheDetail = nz(.Item("BrancheDetail"), "").ToString
                    FI.Betriebsgroesse = nz(.Item("Betriebsgroesse"), "").ToString
                    FI.Bemerkung = nz(.Item("Bemerkung"), "").ToString
                    FI.ErstelltVon = nz(.Item("ErstelltVon"), "").ToString
                    ' Unlike the client and requirement lists, these dates are assigned from nz
                    ' directly, without objektToDate.
                    FI.ErstelltAm = nz(.Item("ErstelltAm"))
                    FI.Stand = nz(.Item("Stand"))
                    FI.Rechte = .Item("Recht")
                    ' Reuses tmpSQ2 for one round trip per firm, e.g. FIID 7 runs "select
                    ' dbo.AnzahlAnforderungen(7)".
                    tmpSQ2.CommandText = "select dbo.AnzahlAnforderungen(" & FI.FIID & ")"
                    FI.AnzAnforderungen = tmpSQ2.ExecuteScalar
                    FI.LizenzMELTENOR = nz(.Item("LizenzMELTENOR"), "").ToString
                    FI.GeaendertVon = nz(.Item("GeaendertVon"), "").ToString
                    FI.GeaendertAm = nz(.Item("GeaendertAm"))
                    FI.State = clsBaseDbObject.ObjectState.osNotModified
                End With
                ' Firms are keyed by FIID in the returned list, as clients are keyed by KID and
                ' requirements by ID.
                LF.add(FI.FIID, FI)
            Next
        Finally
            dispose()
        End Try
        Return LF
    End Function
#End Region

    ' wandelt die IDs in Zahlen um und verbindet sie mit Kommas
    Private Shared Function IdListe(ByVal IDs As System.Array) As String
        ' The array has one slot per element, so an input {"3", 17} becomes "3,17". A value that
        ' is not numeric makes Convert throw, and the exception propagates through the caller's
        ' Try, where dispose() still runs.
        Dim teile(IDs.GetUpperBound(0)) As String
        For j As Integer = 0 To IDs.GetUpperBound(0)
            teile(j) = Convert.ToInt64(IDs.GetValue(j)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Next
        Return String.Join(",", teile)
    End Function


End Class
End Namespace
