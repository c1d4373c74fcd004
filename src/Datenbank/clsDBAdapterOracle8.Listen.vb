Imports System.Data.OracleClient
Imports nornetia.Hilfsklassen
Imports nornetia.Profile

Namespace Datenbank

    Partial Public Class clsDBAdapterOracle8
        Inherits clsDbAdapter

#Region "Datenselektion für Liste"

        ''' <summary>
        ''' Loads list collections of requirements (Anforderungen) and clients (Klienten) from
        ''' Oracle views, limited to rows for the current user's BID and optionally to given IDs or
        ''' an extra WHERE fragment. Both methods build the SQL as a string, fill a DataTable
        ''' through an OracleDataAdapter and copy each row into a typed object keyed by its ID. A
        ''' query with neither IDs nor a clause returns an empty collection flagged Ueberfuellt when
        ''' its row count exceeds LieferungGrenze. getLAnforderungen with a clause runs in two
        ''' passes: it first collects matching AIDs, then calls itself with those IDs and an empty
        ''' clause to load the full rows. getLKlienten also calls the stored function
        ''' PKG_Listen.AnzahlFaehigkeiten once per client to fill its skill count.
        ''' </summary>
        Public Overrides Function getLAnforderungen(ByVal recht As ObjektRecht, ByVal Firma As clsFirma, ByVal AIDs As System.Array, ByVal WhereClause As String) As clsLAnforderungen
            ' Zu übergebene Info für eine Anforderung mit der angegebenen ID in einen DataReader laden
            '   Kann eine spezielle ID sein, eine ID aus einer Firma oder bei "" alle Anforderungen
            '   evtl. links über Firma sortiert
            Dim Ausgabe As New clsLAnforderungen
            Dim SQL As String
            Dim InList As String
            Dim D As DataRow

            Try
                ' With a WhereClause only the AIDs are selected, and the join with the features
                ' view m and the firms view fi lets the caller's clause refer to columns of all
                ' three.
                If WhereClause <> "" Then
                    'von übergebenener Whereclausel durchsuchen
                    SQL = "SELECT a.AID "
                    SQL += " FROM meltenor.AnforderungenVSel A, meltenor.MerkmaleAnfVsel M, meltenor.FirmenVSel fi "
                    SQL += " WHERE a.AID = m.AID "
                    SQL += "   AND a.FIID = fi.FIID"
                    ' Rechte aufnehmen
                    If Not clsBaseDbObject.darfSehen(recht) Then
                        SQL += " AND a.Recht=" & recht
                    End If
                Else
                    ' Without a clause, the owner view or the selection view is queried, both
                    ' filtered by the current user's BID; every later fragment starts with AND so
                    ' it extends this WHERE.
                    Select Case recht
                        Case ObjektRecht.orBESITZER
                            SQL = "SELECT A.* FROM meltenor.AnforderungenVOwner  A  WHERE BID=" & Benutzer.BID
                        Case Else
                            SQL = "SELECT A.* FROM meltenor.AnforderungenVSel  A  WHERE BID=" & Benutzer.BID

                    End Select
                End If
                ' A given firm limits the rows to its FIID; without one, rows with FIID 0 are left
                ' out.
                If Not IsNothing(Firma) Then
                    SQL &= " AND a.FIID=" & Firma.FIID
                Else
                    SQL &= " AND a.FIID <> 0"
                End If
                If Not IsNothing(AIDs) Then
                    ' GetUpperBound(0) is 0 for a single element, which gives an equality test,
                    ' and above 0 for several, which gives an IN list; for example {3,7,9} has
                    ' upper bound 2 and yields " AND a.AID IN(3,7,9)". An empty array has upper
                    ' bound -1, matches neither case and adds no ID filter.
                    Select Case AIDs.GetUpperBound(0)
                        Case 0
                            InList = " AND a.AID=" & AIDs.GetValue(0).ToString
                        Case Is > 0
                            ' Declaring the array with the upper bound gives it one slot per
                            ' element of AIDs, so CopyTo fills it completely before the Join.
                            Dim Liste(AIDs.GetUpperBound(0)) As String
                            AIDs.CopyTo(Liste, 0)
                            InList = " AND a.AID IN(" & String.Join(",", Liste) & ")"
                    End Select
                    If InList <> "" Then SQL &= InList
                End If
                ' In the clause pass, GROUP BY a.AID returns each requirement once even when the
                ' join with the features view produces several rows for it. The full-row pass
                ' sorts by FIID so that rows of the same firm arrive together.
                If WhereClause <> "" Then
                    SQL &= " AND " & WhereClause & " GROUP BY a.AID"
                Else
                    SQL &= " ORDER BY a.FIID"

                End If

                Dim DataAdapt As New OracleDataAdapter

                DataAdapt.SelectCommand = New OracleCommand(SQL, Me.Conn)
                Dim DTab As New DataTable
                DataAdapt.Fill(DTab)

                ' The limit applies only when no IDs and no clause were given, so the recursive
                ' second pass, which always receives IDs, is never cut off here.
                If IsNothing(AIDs) And WhereClause = "" AndAlso DTab.Rows.Count > LieferungGrenze Then
                    Ausgabe.Ueberfuellt = True
                    Return Ausgabe
                End If

                If WhereClause <> "" Then
                    Dim Zeilenzahl As Integer
                    ' Column 0 holds the AID, because the clause query selects only that column;
                    ' each value is stored as a string in a new array sized to the row count.
                    AIDs = System.Array.CreateInstance(GetType(String), DTab.Rows.Count)
                    Zeilenzahl = 0
                    For Each D In DTab.Rows
                        AIDs.SetValue(D(0).ToString, Zeilenzahl)
                        Zeilenzahl += 1
                    Next
                    ' No matches ends the method with the empty collection and skips the second
                    ' query.
                    If Zeilenzahl > 0 Then
                        ' The recursive call takes the Else branch with the collected IDs and
                        ' returns fully populated objects, which replace the empty collection.
                        Ausgabe = Me.getLAnforderungen(recht, Firma, AIDs, "")
                    Else
                        Return Ausgabe
                    End If
                Else
                    Dim Anf As clsAnforderung
                    For Each D In DTab.Rows
                        With D
                            ' Firmenobjekte mitschicken
                            If IsNothing(Firma) Then
                                Firma = Me.getFirma(ObjektRecht.orLESEN, CType(.Item("FIID"), Integer))
                            Else
                                If Firma.FIID <> CType(.Item("FIID"), Integer) Then
                                    Firma = Me.getFirma(ObjektRecht.orLESEN, CType(.Item("FIID"), Integer))
                                End If
                            End If
                            ' A row whose firm comes back as Nothing produces no requirement
                            ' object.
                            If Not IsNothing(Firma) Then
                                Anf = New clsAnforderung(Firma)
                                ' State is held at osLoad while the properties are assigned and
                                ' switched to osNotModified after the last one, so a freshly
                                ' loaded object starts out unchanged.
                                Anf.State = clsBaseDbObject.ObjectState.osLoad
                                Anf.ID = CType(.Item("AID"), Integer)

                                ' nz turns a database NULL into "" before ToString; date columns
                                ' go through objektToDate instead.
                                Anf.FirmaAbteilung = clsConverter.nz(.Item("FirmaAbteilung"), "").ToString
                                Anf.Branche = clsConverter.nz(.Item("Branche"), "").ToString
                                Anf.BrancheDetail = clsConverter.nz(.Item("BrancheDetail"), "").ToString
                                Anf.Betriebsgroesse = clsConverter.nz(.Item("Betriebsgroesse"), "").ToString
                                Anf.Ansprechpartner = clsConverter.nz(.Item("Ansprechpartner"), "").ToString
                                Anf.Telefon = clsConverter.nz(.Item("Telefon"), "").ToString
                                Anf.Taetigkeit = clsConverter.nz(.Item("Taetigkeit"), "").ToString
                                Anf.Beruf = clsConverter.nz(.Item("Beruf"), "").ToString
                                Anf.Fachrichtung = clsConverter.nz(.Item("Fachrichtung"), "").ToString
                                Anf.Arbeitsaufgabe = clsConverter.nz(.Item("Arbeitsaufgabe"), "").ToString
                                Anf.Arbeitsorte = clsConverter.nz(.Item("Arbeitsorte"), "").ToString
                                Anf.Arbeitsmarkt = clsConverter.nz(.Item("Arbeitsmarkt"), "").ToString
                                Anf.EinzelneAufgaben = clsConverter.nz(.Item("EinzelneAufgaben"), "").ToString
                                Anf.NotwendigeQualifikationen = clsConverter.nz(.Item("NotwendigeQualifikationen"), "").ToString
                                Anf.NotQualDetail = clsConverter.nz(.Item("NotQualDetail"), "").ToString
                                Anf.FormaleQualifikationen = clsConverter.nz(.Item("FormaleQualifikationen"), "").ToString
                                Anf.LohnGehalt = clsConverter.nz(.Item("LohnGehalt"), "").ToString
                                Anf.Arbeitsmittel = clsConverter.nz(.Item("Arbeitsmittel"), "").ToString
                                Anf.Bemerkung = clsConverter.nz(.Item("Bemerkung"), "").ToString
                                Anf.BemerkungDatenerhebung = clsConverter.nz(.Item("BemerkungDatenerhebung"), "").ToString
                                Anf.Stand = clsConverter.objektToDate(clsConverter.nz(.Item("Stand")))
                                Anf.ErstelltAm = clsConverter.objektToDate(clsConverter.nz(.Item("ErstelltAm")))
                                Anf.ErstelltVon = clsConverter.nz(.Item("ErstelltVon"), "").ToString
                                Anf.Rechte = CType(.Item("Recht"), ObjektRecht)
                                Anf.LizenzMELTENOR = clsConverter.nz(.Item("LizenzMELTENOR"), "").ToString
                                Anf.GeaendertVon = clsConverter.nz(.Item("GeaendertVon"), "").ToString
                                Anf.GeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("GeaendertAm")))
                                Anf.State = clsBaseDbObject.ObjectState.osNotModified
                                ' The collection is keyed by AID.
                                Ausgabe.add(Anf.ID, Anf)
                            End If
                        End With
                    Next
                End If
            Finally
                ' The Finally block calls dispose on every exit path, including the early returns
                ' for overflow and for no matches, and also inside the recursive call.
                Me.dispose()
            End Try
            Return Ausgabe
        End Function

        Public Overrides Function getLKlienten(ByVal recht As ObjektRecht, ByVal KIDs As System.Array, ByVal WhereClause As String) As clsLKlienten
            ' Klienten mit den angegebenen IDs bzw. alle sichtbaren Klienten laden
            Dim SQL As String
            Dim InList As String
            Dim D As DataRow
            Dim Ausgabe As clsLKlienten
            Dim Klient As clsKlient

            Try
                ' As with requirements, the owner view or the selection view is chosen by the
                ' requested right, and both are restricted to the current user's BID.
                Select Case recht
                    Case ObjektRecht.orBESITZER
                        SQL = "SELECT * FROM meltenor.KlientenVOwner K  WHERE BID=" & Benutzer.BID
                    Case Else
                        SQL = "SELECT * FROM meltenor.KlientenVSel K  WHERE BID=" & Benutzer.BID
                End Select

                If Not IsNothing(KIDs) Then
                    ' The same single-ID and IN-list rules as for AIDs apply; an empty array adds
                    ' no filter.
                    Select Case KIDs.GetUpperBound(0)
                        Case 0
                            InList = " AND k.KID=" & KIDs.GetValue(0).ToString
                        Case Is > 0
                            Dim Liste(KIDs.GetUpperBound(0)) As String
                            KIDs.CopyTo(Liste, 0)
                            InList = " AND k.KID IN(" & String.Join(",", Liste) & ")"
                    End Select
                    If InList <> "" Then SQL &= InList
                End If
                ' The caller's clause is appended unchanged after an AND, following any ID filter.
                If WhereClause <> "" Then SQL &= " AND " & WhereClause

                Ausgabe = New clsLKlienten
                Dim DataAdapt As New OracleDataAdapter

                DataAdapt.SelectCommand = New OracleCommand(SQL, Me.Conn)
                Dim DTab As New DataTable
                DataAdapt.Fill(DTab)

                ' The overflow check returns before the stored-function command is built, so no
                ' per-client calls are made.
                If IsNothing(KIDs) And WhereClause = "" AndAlso DTab.Rows.Count > LieferungGrenze Then
                    Ausgabe.Ueberfuellt = True
                    Return Ausgabe
                End If
                Dim C As OracleCommand
                Dim P1, P2 As OracleParameter
                ' The command is created and prepared once before the loop, and only the pKID
                ' value changes for each client.
                C = New OracleCommand("PKG_Listen.AnzahlFaehigkeiten", Me.Conn)
                C.CommandType = CommandType.StoredProcedure

                ' Datenobjekt erzeugen und der Collection zufügen
                P1 = New OracleParameter("pKID", OracleType.Number)
                P2 = New OracleParameter("Ret", OracleType.Number)
                ' Ret is declared as the return value so that it receives the function's result
                ' after ExecuteNonQuery.
                P2.Direction = ParameterDirection.ReturnValue
                P1.Direction = ParameterDirection.Input
                C.Parameters.Add(P1)
                C.Parameters.Add(P2)

                C.Prepare()

                For Each D In DTab.Rows
                    ' Each client is built with the current Benutzer rather than with a firm
                    ' object.
                    Klient = New clsKlient(Benutzer)
                    Klient.State = clsBaseDbObject.ObjectState.osLoad
                    With D
                        Klient.KID = CType(.Item("KID"), Integer)
                        Klient.Anrede = clsConverter.nz(.Item("Anrede"), "").ToString
                        Klient.Titel = clsConverter.nz(.Item("Titel"), "").ToString
                        Klient.Zuname = clsConverter.nz(.Item("Zuname"), "").ToString
                        Klient.Vorname = clsConverter.nz(.Item("Vorname"), "").ToString
                        Klient.Geburtsdatum = clsConverter.objektToDate(clsConverter.nz(.Item("Geburtsdatum")))
                        Klient.GDB_Behinderung = clsConverter.nz(.Item("GDB_Behinderung"), "").ToString
                        ' Numeric columns go through nz without a default and are then converted
                        ' with CType to Integer.
                        Klient.Schwerbehindert = CType(clsConverter.nz(.Item("Schwerbehindert")), Integer)
                        Klient.Strasse = clsConverter.nz(.Item("Strasse"), "").ToString
                        Klient.NPlz = clsConverter.nz(.Item("NPlz"), "").ToString
                        Klient.PLZ = clsConverter.nz(.Item("Plz"), "").ToString
                        Klient.Ort = clsConverter.nz(.Item("Ort"), "").ToString
                        Klient.Telefon = clsConverter.nz(.Item("Telefon"), "").ToString
                        Klient.Familienstand = clsConverter.nz(.Item("Familienstand"), "").ToString
                        Klient.AnzahlKinder = CType(clsConverter.nz(.Item("AnzahlKinder")), Integer)
                        Klient.Taetigkeit = clsConverter.nz(.Item("Taetigkeit"), "").ToString
                        Klient.Status = CType(clsConverter.nz(.Item("Status")), Integer)
                        Klient.Arbeitsunfaehig = CType(clsConverter.nz(.Item("Arbeitsunfaehig")), Integer)
                        Klient.Arzt = clsConverter.nz(.Item("Arzt"), "").ToString
                        Klient.ICD_Diagnose = clsConverter.nz(.Item("ICD_Diagnose"), "").ToString
                        Klient.Hauptdiagnose = clsConverter.nz(.Item("Hauptdiagnose"), "").ToString
                        Klient.Diagnose = clsConverter.nz(.Item("Diagnose"), "").ToString
                        Klient.RehaMassnahmen = clsConverter.nz(.Item("RehaMassnahmen"), "").ToString
                        Klient.Berufsanamnese = clsConverter.nz(.Item("Berufsanamnese"), "").ToString
                        Klient.Bemerkung = clsConverter.nz(.Item("Bemerkung"), "").ToString
                        Klient.ErstelltVon = clsConverter.nz(.Item("ErstelltVon"), "").ToString
                        Klient.ErstelltAm = clsConverter.objektToDate(clsConverter.nz(.Item("ErstelltAm")))
                        Klient.Stand = clsConverter.objektToDate(clsConverter.nz(.Item("Stand")))
                        Klient.Rechte = CType(.Item("Recht"), ObjektRecht)

                        ' Each row costs one extra database round trip: the client's KID is passed
                        ' in, and the returned count is read from Ret.
                        C.Parameters("pKID").Value = Klient.KID
                        C.ExecuteNonQuery()
                        Klient.AnzFaehigkeiten = CType(C.Parameters("Ret").Value, System.Int32)

                        Klient.LizenzMELTENOR = clsConverter.nz(.Item("LizenzMELTENOR"), "").ToString
                        Klient.GeaendertVon = clsConverter.nz(.Item("GeaendertVon"), "").ToString
                        Klient.GeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("GeaendertAm")))
                        Klient.State = clsBaseDbObject.ObjectState.osNotModified
                    End With
                    ' The collection is keyed by KID.
                    Ausgabe.add(Klient.KID, Klient)
                Next
            Finally
                ' As in getLAnforderungen, dispose runs in Finally, including after the early
                ' overflow return.
                Me.dispose()
            End Try
            Return Ausgabe
        End Function

#End Region

    End Class

End Namespace
