Imports System.Data.SqlClient
Imports nornetia.Hilfsklassen

Namespace Datenbank
    Partial Public Class clsDBAdapterSQL2000
        Inherits clsDbAdapter

#Region "Profile"

        ''' <summary>
        ''' Works in one of two modes. With a WhereClause, a first query only collects the matching
        ''' FIDs from a join of abilities, clients and their feature values, and the method then
        ''' calls itself with those IDs and an empty WhereClause to load the full rows. Without one,
        ''' it lists full rows of the current user (Benutzer.BID) directly, from the owner view for
        ''' orBESITZER and from the selection view otherwise.
        ''' </summary>
        Public Overrides Function getLFaehigkeiten(ByVal recht As ObjektRecht, ByVal Klient As Profile.clsKlient, _
                                                   ByVal FIDs As Array, ByVal WhereClause As String) As nornetia.Profile.clsLFaehigkeiten
            ' KIDfilter holds the FID restriction, not a client filter. An FIDs array with no
            ' elements matches neither case below, so KIDfilter stays Nothing and, because Nothing
            ' compares equal to "" in Visual Basic, no FID restriction is added.
            Dim StrSQL, KIDfilter As String
            Dim Tabelle As New DataTable
            Dim Fae As Profile.clsFaehigkeit
            Dim LFaehigkeiten As Profile.clsLFaehigkeiten = New Profile.clsLFaehigkeiten
            Dim LKlienten As Profile.clsLFaehigkeiten = New Profile.clsLFaehigkeiten

            Try
                LFaehigkeiten = New Profile.clsLFaehigkeiten
                If WhereClause <> "" Then
                    StrSQL = "SELECT f.FID "
                    StrSQL &= " FROM FaehigkeitenVSel f, KlientenVSel k, MerkmaleFaeVsel m  "
                    StrSQL &= " WHERE f.KID = k.KID"
                    StrSQL &= "   AND f.FID = m.FID"
                    ' Only in the WhereClause mode. When darfSehen(recht) is false, rows are
                    ' limited to those whose Recht equals the requested right.
                    If Not clsBaseDbObject.darfSehen(recht) Then StrSQL &= " AND f.Recht=" & recht
                Else
                    ' Both branches end in a WHERE condition on BID, which is what lets every
                    ' later filter start with " AND".
                    Select Case recht
                        Case ObjektRecht.orBESITZER
                            StrSQL = "SELECT * FROM FaehigkeitenVOwner f  WHERE BID=" & Benutzer.BID
                        Case Else
                            StrSQL = "SELECT * FROM FaehigkeitenVSel f  WHERE BID=" & Benutzer.BID
                    End Select
                End If

                ' Applied in both modes. The recursive second pass passes Nothing here, because
                ' the FIDs found in the first pass already carry the client restriction.
                If Not IsNothing(Klient) Then
                    StrSQL &= " AND f.KID=" & Klient.KID
                End If
                If Not IsNothing(FIDs) Then
                    Dim TempArray As String()
                    ' An upper bound of 0 means exactly one ID and gives an equality test. A
                    ' larger bound gives an IN list, for example three IDs 4, 9 and 15 give " AND
                    ' f.FID in(4,9,15)". The elements are copied into a string array so that
                    ' String.Join can build the list.
                    Select Case FIDs.GetUpperBound(0)
                        Case 0
                            KIDfilter = " AND f.FID=" & FIDs.GetValue(0).ToString
                        Case Is > 0
                            ReDim TempArray(FIDs.GetUpperBound(0))
                            FIDs.CopyTo(TempArray, 0)
                            KIDfilter = " AND f.FID in(" & String.Join(",", TempArray) & ")"
                    End Select
                    If KIDfilter <> "" Then StrSQL &= KIDfilter
                End If

                ' The joined query returns one row per matching feature value, so GROUP BY f.FID
                ' reduces it to one row per ability. The listing query is ordered by KID so that
                ' rows of the same client are adjacent for the loop below.
                If WhereClause <> "" Then
                    StrSQL &= " AND " & WhereClause & " GROUP BY f.FID"
                Else
                    StrSQL &= " ORDER BY f.KID"
                End If

                Dim dbDataAdapter = New SqlDataAdapter
                dbDataAdapter.SelectCommand = New SqlCommand(StrSQL, Conn)
                dbDataAdapter.Fill(Tabelle)

                ' The size limit applies only to an unrestricted listing, with no FIDs and no
                ' WhereClause. If LieferungGrenze were 500, a result of 501 rows returns an empty
                ' list flagged Ueberfuellt, and none of the rows is turned into an object.
                If IsNothing(FIDs) And WhereClause = "" Then
                    If Tabelle.Rows.Count > LieferungGrenze Then
                        LFaehigkeiten.Ueberfuellt = True
                        getLFaehigkeiten = LFaehigkeiten
                        Exit Function
                    End If
                End If

                ' The first column of the grouped result is the FID. The IDs are stored as
                ' strings, and the second pass skips the size check because FIDs is then set. When
                ' nothing matched, x stays 0 and the empty list is returned without a second
                ' query.
                If WhereClause <> "" Then
                    FIDs = Array.CreateInstance(GetType(String), Tabelle.Rows.Count)
                    Dim x As Integer = 0
                    For Each dr As DataRow In Tabelle.Rows
                        FIDs.SetValue(dr(0).ToString, x)
                        x += 1
                    Next
                    If x > 0 Then
                        getLFaehigkeiten = getLFaehigkeiten(recht, Nothing, FIDs, "")
                        Exit Function
                    End If
                    getLFaehigkeiten = LFaehigkeiten
                    Exit Function
                Else
                    For Each ro As DataRow In Tabelle.Rows

                        With ro
                            ' Because the rows are sorted by KID, the client is loaded through
                            ' getKlient only when the KID changes, once per group of rows. If
                            ' getKlient returns Nothing, that row is skipped.
                            If IsNothing(Klient) Then
                                Klient = getKlient(ObjektRecht.orLESEN, CInt(.Item("KID")))
                            Else
                                If Klient.KID <> CInt(.Item("KID")) Then
                                    Klient = getKlient(ObjektRecht.orLESEN, CInt(.Item("KID")))
                                End If
                            End If
                            If Not IsNothing(Klient) Then
                                Fae = New Profile.clsFaehigkeit(Klient)
                                ' The object stays in osLoad while its fields are filled and is
                                ' switched to osNotModified only after the last assignment, so a
                                ' freshly loaded ability starts out unmodified.
                                Fae.State = clsBaseDbObject.ObjectState.osLoad

                                Fae.ID = CInt(.Item("FID"))
                                ' nz turns a database null into an empty string before ToString.
                                ' The dates go through nz and objektToDate. Recht is converted
                                ' with CInt alone, so that column must not be null.
                                Fae.Auftraggeber = clsConverter.nz(.Item("Auftraggeber"), "").ToString
                                Fae.Kostentraeger = clsConverter.nz(.Item("Kostentraeger"), "").ToString
                                Fae.ICD_Diagnose = clsConverter.nz(.Item("ICD_Diagnose"), "").ToString
                                Fae.Hauptdiagnose = clsConverter.nz(.Item("Hauptdiagnose"), "").ToString
                                Fae.Diagnose = clsConverter.nz(.Item("Diagnose"), "").ToString
                                Fae.Untersuchungsgrund = clsConverter.nz(.Item("Untersuchungsgrund"), "").ToString
                                Fae.Bemerkung = clsConverter.nz(.Item("Bemerkung"), "").ToString
                                Fae.BemerkungDatenerhebung = clsConverter.nz(.Item("BemerkungDatenerhebung"), "").ToString
                                Fae.ErstelltVon = clsConverter.nz(.Item("ErstelltVon"), "").ToString
                                Fae.ErstelltAm = clsConverter.objektToDate(clsConverter.nz(.Item("ErstelltAm")))
                                Fae.Stand = clsConverter.objektToDate(clsConverter.nz(.Item("Stand")))
                                Fae.Rechte = CInt(.Item("Recht"))
                                Fae.LizenzMELTENOR = clsConverter.nz(.Item("LizenzMELTENOR"), "").ToString
                                Fae.GeaendertVon = clsConverter.nz(.Item("GeaendertVon"), "").ToString
                                Fae.GeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("GeaendertAm")))

                                Fae.State = clsBaseDbObject.ObjectState.osNotModified
                                LFaehigkeiten.add(Fae.ID, Fae)
                            End If
                        End With
                    Next

                End If

                getLFaehigkeiten = LFaehigkeiten
            Finally
                Me.dispose()
            End Try

        End Function

        ''' <summary>
        ''' Mirrors getLFaehigkeiten for comparisons: a WhereClause triggers a first pass over the
        ''' comparison and feature value views that only collects VIDs, followed by a recursive load
        ''' of full rows. There is no client filter, and the listing query has no ORDER BY.
        ''' </summary>
        Public Overrides Function getLVergleiche(ByVal recht As ObjektRecht,
                                                 ByVal VIDs As Array,
                                                 ByVal WhereClause As String,
                                                 ByVal VergleichTyp As Profile.clsVergleich.pvTyp) As nornetia.Profile.clsLVergleiche
            Dim StrSQL As String
            Dim VIDfilter As String

            Dim Tabelle As New DataTable
            Dim dr As DataRow
            Dim i As Integer

            Try
                ' The function's own return variable serves as the list that the loop below fills.
                getLVergleiche = New Profile.clsLVergleiche

                If WhereClause <> "" Then
                    StrSQL = "SELECT v.VID FROM VergleicheVSel V, MerkmaleVerVsel m "
                    StrSQL &= " WHERE v.VID = m.VID"
                    ' When darfSehen(recht) is false, only comparisons whose Recht equals the
                    ' requested right are kept.
                    If Not clsBaseDbObject.darfSehen(recht) Then
                        StrSQL &= " AND v.Recht=" & recht
                    End If
                Else
                    Select Case recht
                        Case ObjektRecht.orBESITZER
                            StrSQL = "SELECT * FROM VergleicheVOwner v WHERE v.BID=" & Benutzer.BID
                        Case Else
                            StrSQL = "SELECT * FROM VergleicheVSel v where v.BID=" & Benutzer.BID
                    End Select
                End If
                If Not IsNothing(VIDs) Then
                    ' Same rule as for FIDs: a single ID gives an equality test and several give
                    ' an IN list. An empty array adds no VID restriction.
                    Select Case VIDs.GetUpperBound(0)
                        Case 0
                            VIDfilter = " AND v.VID=" & VIDs.GetValue(0).ToString
                        Case Is > 0
                            Dim TempArray(VIDs.GetUpperBound(0)) As String
                            VIDs.CopyTo(TempArray, 0)
                            VIDfilter = " AND v.VID IN(" & String.Join(",", TempArray) & ")"
                    End Select
                    If VIDfilter <> "" Then
                        StrSQL &= VIDfilter
                    End If
                Else
                    ' The type filter applies only when no VIDs are given. pvtNone means all
                    ' types, which is why the recursive call passes it.
                    If VergleichTyp <> Profile.clsVergleich.pvTyp.pvtNone Then
                        StrSQL &= " and ProfilVergleichTyp=" & VergleichTyp
                    End If
                End If

                If WhereClause <> "" Then
                    ' The join yields one row per matching feature value, and GROUP BY v.VID
                    ' reduces it to one row per comparison.
                    StrSQL &= " AND " & WhereClause & " GROUP BY v.VID"
                End If

                Dim dbdataAdapter = New SqlDataAdapter
                dbdataAdapter.SelectCommand = New SqlCommand(StrSQL, Conn)
                dbdataAdapter.Fill(Tabelle)


                ' The same size limit as for abilities, checked only for an unrestricted listing.
                ' An oversized result comes back empty with Ueberfuellt set.
                If IsNothing(VIDs) And WhereClause = "" Then
                    If Tabelle.Rows.Count > LieferungGrenze Then
                        getLVergleiche.Ueberfuellt = True
                        getLVergleiche = getLVergleiche
                        Exit Function
                    End If
                End If

                ' The first column holds the VID. If no row matched, the empty list is returned
                ' and no second query runs.
                If WhereClause <> "" Then
                    VIDs = Array.CreateInstance(GetType(String), Tabelle.Rows.Count)
                    i = 0
                    For Each dr In Tabelle.Rows
                        VIDs.SetValue(dr(0).ToString, i)
                        i += 1
                    Next
                    If i > 0 Then
                        getLVergleiche = getLVergleiche(recht, VIDs, "", Profile.clsVergleich.pvTyp.pvtNone)
                        Exit Function
                    End If
                    getLVergleiche = getLVergleiche
                    Exit Function
                End If
                For Each dr In Tabelle.Rows

                    ' Each row gets its own comparison object, built with the current Benutzer and
                    ' filled while in osLoad state.
                    Dim Vergleich = New Profile.clsVergleich(Benutzer)
                    Vergleich.State = clsBaseDbObject.ObjectState.osLoad

                    With dr
                        Vergleich.ID = CInt(.Item("VID"))
                        Vergleich.LProfil = CInt(clsConverter.nz(.Item("LProfil")))
                        Vergleich.RProfil = CInt(clsConverter.nz(.Item("RProfil")))
                        Vergleich.profilVergleichTyp = CInt(clsConverter.nz(.Item("profilVergleichTyp")))
                        Vergleich.LAnzeigeW = clsConverter.nz(.Item("LAnzeige"), "").ToString
                        Vergleich.RAnzeigeW = clsConverter.nz(.Item("RAnzeige"), "").ToString
                        Vergleich.anzHM = CInt(clsConverter.nz(.Item("AnzHM")))
                        Vergleich.anzHMUeber = CInt(clsConverter.nz(.Item("AnzHMUeber")))
                        Vergleich.anzHMUnter = CInt(clsConverter.nz(.Item("AnzHMUnter")))
                        Vergleich.anzDM = CInt(clsConverter.nz(.Item("AnzDM")))
                        Vergleich.anzDMUeber = CInt(clsConverter.nz(.Item("AnzDMUeber")))
                        Vergleich.anzDMUnter = CInt(clsConverter.nz(.Item("AnzDMUnter")))
                        Vergleich.LLizenz = clsConverter.nz(.Item("LLizenz"), "").ToString
                        Vergleich.RLizenz = clsConverter.nz(.Item("RLizenz"), "").ToString
                        Vergleich.LStand = clsConverter.objektToDate(clsConverter.nz(.Item("LStand")))
                        Vergleich.RStand = clsConverter.objektToDate(clsConverter.nz(.Item("RStand")))

                        Vergleich.LProfilTyp = CInt(clsConverter.nz(.Item("LProfilTyp")))
                        Vergleich.RProfilTyp = CInt(clsConverter.nz(.Item("RProfilTyp")))

                        Vergleich.LBearbeiter = clsConverter.nz(.Item("LBearbeiter"), "").ToString
                        Vergleich.RBearbeiter = clsConverter.nz(.Item("RBearbeiter"), "").ToString
                        Vergleich.LGeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("LGeaendertAm")))
                        Vergleich.RGeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("RGeaendertAm")))
                        Vergleich.Stand = clsConverter.objektToDate(clsConverter.nz(.Item("Stand")))

                        Vergleich.Bemerkung = clsConverter.nz(.Item("Bemerkung"), "").ToString
                        Vergleich.ErstelltVon = clsConverter.nz(.Item("ErstelltVon"), "").ToString
                        Vergleich.ErstelltAm = clsConverter.objektToDate(clsConverter.nz(.Item("ErstelltAm")))
                        Vergleich.Rechte = CInt(.Item("Recht"))

                        ' Decides the link state of the left profile. For an Anforderung the
                        ' joined LAID and LAGeaendertAm are checked, for any other type LFID and
                        ' LFGeaendertAm. A null or zero ID gives lsUnavailable. Otherwise, if the
                        ' linked profile was changed later than the LGeaendertAm stored with the
                        ' comparison, the state is lsChanged. If neither holds, LLinkState is left
                        ' as the new object set it.
                        Select Case Vergleich.LProfilTyp
                            Case Profile.clsProfil.ProfilTyp.ptAnforderung
                                If CInt(clsConverter.nz(.Item("LAID"), 0)) = 0 Then
                                    Vergleich.LLinkState = Profile.clsVergleich.linkState.lsUnavailable
                                ElseIf CDate(clsConverter.objektToDate(clsConverter.nz(.Item("LAGeaendertAm")))) > Vergleich.LGeaendertAm Then
                                    Vergleich.LLinkState = Profile.clsVergleich.linkState.lsChanged
                                End If
                            Case Else
                                If CInt(clsConverter.nz(.Item("LFID"), 0)) = 0 Then
                                    Vergleich.LLinkState = Profile.clsVergleich.linkState.lsUnavailable
                                ElseIf CDate(clsConverter.objektToDate(clsConverter.nz(.Item("LFGeaendertAm")))) > Vergleich.LGeaendertAm Then
                                    Vergleich.LLinkState = Profile.clsVergleich.linkState.lsChanged
                                End If
                        End Select
                        ' The same rule for the right profile, using RAID or RFID and comparing
                        ' against RGeaendertAm.
                        Select Case Vergleich.RProfilTyp
                            Case Profile.clsProfil.ProfilTyp.ptAnforderung
                                If CInt(clsConverter.nz(.Item("RAID"), 0)) = 0 Then
                                    Vergleich.RLinkState = Profile.clsVergleich.linkState.lsUnavailable
                                ElseIf CDate(clsConverter.objektToDate(clsConverter.nz(.Item("RAGeaendertAm")))) > Vergleich.RGeaendertAm Then
                                    Vergleich.RLinkState = Profile.clsVergleich.linkState.lsChanged
                                End If
                            Case Else
                                If CInt(clsConverter.nz(.Item("RFID"), 0)) = 0 Then
                                    Vergleich.RLinkState = Profile.clsVergleich.linkState.lsUnavailable
                                ElseIf CDate(clsConverter.objektToDate(clsConverter.nz(.Item("RFGeaendertAm")))) > Vergleich.RGeaendertAm Then
                                    Vergleich.RLinkState = Profile.clsVergleich.linkState.lsChanged
                                End If
                        End Select
                        Vergleich.LizenzMELTENOR = clsConverter.nz(.Item("LizenzMELTENOR"), "").ToString
                        Vergleich.GeaendertVon = clsConverter.nz(.Item("GeaendertVon"), "").ToString
                        Vergleich.GeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("GeaendertAm")))

                        Vergleich.State = clsBaseDbObject.ObjectState.osNotModified

                        getLVergleiche.add(Vergleich.ID, Vergleich)

                    End With
                Next

            Finally
                Me.dispose()
            End Try

        End Function

        ''' <summary>
        ''' Reads two tables and hands both to the overload of getLMerkmale. The first is the
        ''' profile's stored values, sorted by MID and passed as DV. The second is the full feature
        ''' catalog from MerkmaleVSel, sorted by VaterMID and turned into a template by
        ''' getLMerkmaleTemplate. When UseFilter is false, DV stays Nothing.
        ''' </summary>
        Public Overrides Function getLMerkmale(ByVal Profil As Profile.clsProfil) As nornetia.Merkmale.clsLMerkmale
            Dim DV As DataView
            Dim StrSQL As String
            Dim UseFilter As Boolean = True
            Dim dbDataAdapter As SqlDataAdapter

            Dim typ As Profile.clsProfilBesitzer.ProfilBesitzerTyp
            ' A profile without an owner counts as pbtUnknown and takes the Case Else path, which
            ' reads values by profile ID.
            If IsNothing(Profil.Besitzer) Then
                typ = Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtUnknown
            Else
                typ = Profil.Besitzer.Typ
            End If

            Dim Tabelle As New DataTable

            Try
                Select Case typ
                    Case Profile.clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche
                        'Merkmale ohne Werte , Snapshot
                        StrSQL = "SELECT * FROM SMWerteVSEL WHERE Bereich=" & Profil.Typ
                        ' A search owner reads SMWerteVSEL by area (Bereich = profile type). Its
                        ' values are used only when the profile already has a MerkmalListe.
                        UseFilter = Not IsNothing(Profil.MerkmalListe)
                    Case Else
                        Select Case Profil.Typ
                            Case Profile.clsProfil.ProfilTyp.ptAnforderung
                                StrSQL = "SELECT * FROM MerkmaleAnfVSel WHERE AID="
                            Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
                                StrSQL = "SELECT * FROM MerkmaleFaeVSel WHERE FID="
                            Case Profile.clsProfil.ProfilTyp.ptVergleich
                                StrSQL = "SELECT * FROM MerkmaleVerVSel WHERE VID="
                        End Select
                        ' A profile with an ID of 0 or less has no stored values, so the value
                        ' query is built but never run, and DV stays Nothing.
                        UseFilter = Profil.ID > 0
                        StrSQL &= Profil.ID
                End Select

                ' One adapter serves both queries. Its command text is replaced below, so the
                ' catalog is read through the same command after the optional value fill.
                dbDataAdapter = New SqlDataAdapter(StrSQL, Conn)

                If UseFilter Then
                    Dim TempProfilTable As New DataTable
                    dbDataAdapter.Fill(TempProfilTable)
                    ' The value table is sorted on MID before its DefaultView is handed on as DV.
                    TempProfilTable.DefaultView.Sort = "MID"
                    DV = TempProfilTable.DefaultView
                End If

                StrSQL = "SELECT * FROM MerkmaleVSel"
                dbDataAdapter.SelectCommand.CommandText = StrSQL
                dbDataAdapter.Fill(Tabelle)
                Tabelle.DefaultView.Sort = "VaterMID"

                ' The catalog view keeps the VaterMID sort that was set on Tabelle.DefaultView
                ' just above.
                getLMerkmale = getLMerkmale(Profil, getLMerkmaleTemplate(Profil, Nothing, Tabelle.DefaultView), DV)

            Finally
                dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns the Wert column of the first matching row, or Nothing when the profile has no
        ''' value stored for that MID.
        ''' </summary>
        Public Overrides Function getMerkmalWert(ByVal Profil As Profile.clsProfil, ByVal MID As Integer) As Object
            Dim strSQL As String
            Dim dbDataAdapter As SqlDataAdapter
            Dim Tabelle As DataTable

            Try
                Select Case Profil.Typ
                    Case Profile.clsProfil.ProfilTyp.ptAnforderung
                        strSQL = "SELECT Wert FROM MerkmaleAnfVSel where AID="
                    Case Profile.clsProfil.ProfilTyp.ptFaehigkeit
                        strSQL = "SELECT Wert FROM MerkmaleFaeVSel where FID="
                    Case Profile.clsProfil.ProfilTyp.ptVergleich
                        strSQL = "SELECT Wert FROM MerkmaleVerVSel where VID="
                End Select
                ' The profile ID and MID are appended as numbers, for example ID 12 and MID 7 give
                ' "... where AID=12 AND MID=7" for an Anforderung.
                strSQL &= Profil.ID & " AND MID=" & MID

                dbDataAdapter = New SqlDataAdapter(strSQL, conn)
                Tabelle = New DataTable
                dbDataAdapter.Fill(Tabelle)
                If Tabelle.Rows.Count > 0 Then getMerkmalWert = Tabelle.Rows(0).Item(0) Else getMerkmalWert = Nothing

            Finally
                Me.dispose()
            End Try
        End Function

        ''' <summary>
        ''' Writes only feature values, through save_XMWerte. Adding new features would mean saving
        ''' the whole profile again. Returns True once save_XMWerte returns, and any exception
        ''' passes on to the caller.
        ''' </summary>
        Protected Overrides Function add_T(ByVal Profil As Profile.clsProfil, ByVal LMerkmale As Merkmale.clsLMerkmale) As Boolean
            'Merkmale hinzufügen
            'Allerdings können nur Werte geschrieben werden
            'Neue Merkmale hinzufügen ist ein completete neues Profile speichern

            save_XMWerte(Profil, LMerkmale)
            Return True

        End Function

        ''' <summary>
        ''' The ID is set to -1 before save_Profil, so the profile reaches it without its previous
        ''' ID. Errors from save_Profil propagate, so True only means it returned.
        ''' </summary>
        Public Overrides Function add(ByVal profil As Profile.clsProfil, ByVal LMerkmale As Merkmale.clsLMerkmale) As Boolean

            'Neues Profile speichern

            profil.ID = -1

            'Profildetails erzeugen und speichern
            save_Profil(profil, LMerkmale)
            Return True

        End Function

        ''' <summary>
        ''' Delegates to save_Profilbesitzer and returns True once that call returns.
        ''' </summary>
        Public Overrides Function add(ByVal ProfilBesitzer As Profile.clsProfilBesitzer) As Boolean
            'Neuer Besitzer eintragen
            save_Profilbesitzer(ProfilBesitzer)
            Return True

        End Function

        Protected Sub transferBaseDBObjectToRow(ByVal pc As SqlParameterCollection, ByVal o As clsBaseDbObject)
            pc.Add(createPar("@pRID", SqlDbType.Int, False, ParameterDirection.InputOutput)).Value = o.ID

            pc.Add(createPar("@pERSTELLTVON", SqlDbType.VarChar, 125, False, ParameterDirection.InputOutput)).Value = getDBstring(o.ErstelltVon)
            pc.Add(createPar("@pERSTELLTAM", SqlDbType.SmallDateTime, False, ParameterDirection.InputOutput)).Value = getDBDate(o.ErstelltAm)
            pc.Add(createPar("@pGEAENDERTVON", SqlDbType.VarChar, 125, True, ParameterDirection.InputOutput)).Value = getDBstring(o.GeaendertVon)
            pc.Add(createPar("@pGEAENDERTAM", SqlDbType.SmallDateTime, True, ParameterDirection.InputOutput)).Value = getDBDate(o.GeaendertAm)
        End Sub

#End Region

    End Class

End Namespace
