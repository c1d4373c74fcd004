Imports System.Data.OracleClient
Imports nornetia.Merkmale
Imports nornetia.Profile
Imports nornetia.Hilfsklassen

Namespace Datenbank


    Partial Public Class clsDBAdapterOracle8
        Inherits nornetia.Datenbank.clsDbAdapter

        ''' <summary>
        ''' Works in one of two modes. With a WhereClause it runs a search that yields only FIDs and
        ''' then calls itself with those FIDs and an empty WhereClause, so that the full rows are
        ''' read in list mode. Without a WhereClause it reads complete rows from the Faehigkeiten
        ''' views and builds the objects directly.
        ''' </summary>
        Public Overrides Function getLFaehigkeiten(ByVal recht As ObjektRecht, ByVal Klient As nornetia.Profile.clsKlient, ByVal FIDs As Array, ByVal WhereClause As String) As nornetia.Profile.clsLFaehigkeiten

            Dim i As Integer = 0
            Dim table As New DataTable
            Dim dataAdapter As OracleDataAdapter
            Dim RechnenFID As String = ""
            Dim LFaehigkeiten As clsLFaehigkeiten
            Try
                LFaehigkeiten = New clsLFaehigkeiten
                'Beginn Suche SQL - Anweisung zusammenstellen

                Dim sqlSelectCmd As String
                ' Search mode joins each Faehigkeit to its Klient and to its Merkmal rows, so the
                ' caller's WhereClause can refer to the aliases f, k and m.
                If WhereClause <> "" Then
                    sqlSelectCmd = "SELECT f.FID "
                    sqlSelectCmd += " FROM meltenor.FaehigkeitenVSel f, meltenor.KlientenVSel k, meltenor.MerkmaleFaeVsel m  "
                    sqlSelectCmd += " WHERE f.KID = k.KID"
                    sqlSelectCmd += "   AND f.FID = m.FID"
                    ' When clsBaseDbObject.darfSehen(recht) is false, the search keeps only rows
                    ' whose Recht equals recht exactly. The BID filter is not applied here; it is
                    ' applied in the recursive list-mode load.
                    If Not clsBaseDbObject.darfSehen(recht) Then
                        sqlSelectCmd += " AND f.Recht=" & CType(recht, Integer)
                    End If
                Else
                    ' orBESITZER reads the owner view, and every other right reads the selection
                    ' view; both are limited to the logged-in user's BID.
                    Select Case recht
                        Case ObjektRecht.orBESITZER
                            sqlSelectCmd = "SELECT * FROM meltenor.FaehigkeitenVOwner f " & _
                                 " WHERE BID=" & Benutzer.BID

                        Case Else
                            sqlSelectCmd = "SELECT * FROM meltenor.FaehigkeitenVSel f " & _
                                 " WHERE BID=" & Benutzer.BID

                    End Select
                End If
                ' A given Klient limits the query to its KID in both modes.
                If Not IsNothing(Klient) Then
                    sqlSelectCmd += " AND f.KID=" & CType(Klient.KID, String)
                End If

                If Not IsNothing(FIDs) Then

                    ' The filter depends on the array's upper bound. One element gives an
                    ' equality, and more give an IN list; for example, {"12","15"} appends " AND
                    ' f.FID in(12,15)". An empty array has upper bound -1, so no FID filter is
                    ' added.
                    Select Case FIDs.GetUpperBound(0)
                        Case 0
                            RechnenFID = " AND f.FID=" & FIDs.GetValue(0).ToString
                        Case Is > 0
                            Dim strFIDs As String() = New String(FIDs.GetUpperBound(0)) {}
                            FIDs.CopyTo(strFIDs, 0)
                            RechnenFID = " AND f.FID in(" + String.Join(",", strFIDs) + ")"
                    End Select
                    If RechnenFID <> "" Then
                        sqlSelectCmd += RechnenFID
                    End If
                End If
                ' A Faehigkeit with several Merkmal rows would appear once per row; GROUP BY f.FID
                ' folds them so each FID is returned once.
                If WhereClause <> "" Then
                    sqlSelectCmd += " AND " & WhereClause & " GROUP BY f.FID"
                Else
                    ' Sorting by KID groups the rows of one Klient together, which the loop below
                    ' relies on to load each Klient only when the KID changes.
                    sqlSelectCmd += " ORDER BY f.KID"
                End If

                dataAdapter = New OracleDataAdapter()
                dataAdapter.SelectCommand = New OracleCommand( _
                  sqlSelectCmd, Conn)
                dataAdapter.Fill(table)
                ' The size limit applies only to an unfiltered list. If the result has more rows
                ' than LieferungGrenze, an empty list flagged Ueberfuellt is returned and no
                ' objects are built. Any FID array, including one produced by the search, skips
                ' this check.
                If IsNothing(FIDs) And WhereClause = "" Then
                    If table.Rows.Count > LieferungGrenze Then
                        LFaehigkeiten.Ueberfuellt = True
                        Return LFaehigkeiten
                    End If
                End If


                ' The search result is turned into a string array of FIDs, the form that the
                ' list-mode filter above joins into its condition.
                If WhereClause <> "" Then
                    FIDs = Array.CreateInstance(GetType(System.String), table.Rows.Count)
                    i = 0

                    For Each dsRow As DataRow In table.Rows
                        FIDs.SetValue(dsRow(0).ToString, i)
                        i += 1
                    Next

                    If i > 0 Then
                        ' Klient is passed as Nothing because the search already applied any
                        ' Klient filter, and the list-mode loop reloads each Klient by KID.
                        Return getLFaehigkeiten(recht, Nothing, FIDs, "")
                    Else
                        Return LFaehigkeiten
                    End If

                Else
                    ' Because the rows are ordered by KID, getKlient runs once per distinct KID.
                    ' For example, rows with KIDs 4, 4 and 7 load two Klienten. With a Klient
                    ' given, every row has its KID, so it is never reloaded.
                    For Each pf As DataRow In table.Rows
                        With pf
                            If IsNothing(Klient) Then
                                Klient = Me.getKlient(ObjektRecht.orLESEN, CInt(.Item("KID")))
                            ElseIf Klient.KID <> CInt(.Item("KID")) Then

                                Klient = Me.getKlient(ObjektRecht.orLESEN, CInt(.Item("KID")))
                            End If
                            ' If getKlient returns Nothing for a KID, the rows of that Klient are
                            ' skipped rather than added.
                            If Not IsNothing(Klient) Then
                                Dim Faehigkeit As New clsFaehigkeit(Klient)
                                ' osLoad is set before the fields are filled and osNotModified
                                ' after, so the assignments are not taken as unsaved changes.
                                Faehigkeit.State = clsBaseDbObject.ObjectState.osLoad
                                Faehigkeit.ID = CInt(.Item("FID"))
                                Faehigkeit.Auftraggeber = clsConverter.nz(.Item("Auftraggeber"), "").ToString
                                Faehigkeit.Kostentraeger = clsConverter.nz(.Item("Kostentraeger"), "").ToString
                                Faehigkeit.ICD_Diagnose = clsConverter.nz(.Item("ICD_Diagnose"), "").ToString
                                Faehigkeit.Hauptdiagnose = clsConverter.nz(.Item("Hauptdiagnose"), "").ToString
                                Faehigkeit.Diagnose = clsConverter.nz(.Item("Diagnose"), "").ToString
                                Faehigkeit.Untersuchungsgrund = clsConverter.nz(.Item("Untersuchungsgrund"), "").ToString
                                Faehigkeit.Bemerkung = clsConverter.nz(.Item("Bemerkung"), "").ToString
                                Faehigkeit.BemerkungDatenerhebung = clsConverter.nz(.Item("BemerkungDatenerhebung"), "").ToString
                                Faehigkeit.ErstelltVon = clsConverter.nz(.Item("ErstelltVon"), "").ToString
                                Faehigkeit.ErstelltAm = clsConverter.objektToDate(clsConverter.nz(.Item("ErstelltAm")))
                                Faehigkeit.Stand = clsConverter.objektToDate(clsConverter.nz(.Item("Stand")))
                                Faehigkeit.Rechte = CType(.Item("Recht"), ObjektRecht)
                                Faehigkeit.LizenzMELTENOR = clsConverter.nz(.Item("LizenzMELTENOR"), "").ToString
                                Faehigkeit.GeaendertVon = clsConverter.nz(.Item("GeaendertVon"), "").ToString
                                Faehigkeit.GeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("GeaendertAm")))
                                Faehigkeit.State = clsBaseDbObject.ObjectState.osNotModified
                                ' The list is keyed by FID.
                                LFaehigkeiten.add(Faehigkeit.ID, Faehigkeit)

                            End If
                        End With
                    Next

                End If


            Finally
                ' dispose runs on every exit, including the early returns. With the recursive call
                ' it runs once for the inner call and again for the outer one.
                dispose()
            End Try

            Return LFaehigkeiten
        End Function

        ''' <summary>
        ''' Follows the same two-mode pattern as getLFaehigkeiten. The search collects VIDs and
        ''' reloads them through a recursive call with an empty WhereClause and pvtNone. It also
        ''' derives, for each side of a Vergleich, whether the linked profile is missing or newer
        ''' than the state stored in the Vergleich.
        ''' </summary>
        Public Overrides Function getLVergleiche(ByVal recht As ObjektRecht, ByVal VIDs As Array, ByVal WhereClause As String, ByVal VergleichTyp As clsVergleich.pvTyp) As clsLVergleiche
            Dim table As New DataTable
            Dim dataAdapter As OracleDataAdapter
            Dim Vergleiche As clsLVergleiche
            Dim sql, RechnenVID As String
            'Beginn Suche SQL - Anweisung zusammenstellen
            Try
                Vergleiche = New clsLVergleiche
                ' The search joins Vergleiche with their Merkmal rows, under the aliases v and m
                ' for the WhereClause.
                If WhereClause <> "" Then
                    sql = "SELECT v.VID FROM meltenor.VergleicheVSel V, meltenor.MerkmaleVerVsel m "
                    sql += " WHERE v.VID = m.VID"
                    If Not clsBaseDbObject.darfSehen(recht) Then
                        sql += " AND v.Recht=" & CType(recht, Integer)
                    End If
                Else
                    ' Any right other than orBESITZER reads the selection view, and orBESITZER
                    ' reads the owner view; both are filtered by the user's BID.
                    Select Case recht
                        Case Is <> ObjektRecht.orBESITZER
                            sql = "SELECT * FROM meltenor.VergleicheVSel v" & _
                                " where v.BID=" & Benutzer.BID

                        Case ObjektRecht.orBESITZER
                            sql = "SELECT * FROM meltenor.VergleicheVOwner v" & _
                                " WHERE v.BID=" & Benutzer.BID

                    End Select

                End If


                If Not IsNothing(VIDs) Then

                    ' One VID gives an equality, and more give an IN list. An empty array leaves
                    ' RechnenVID unset, which compares equal to "" in VB, so no filter is added.
                    Select Case VIDs.GetUpperBound(0)
                        Case 0
                            RechnenVID = " AND v.VID=" & VIDs.GetValue(0).ToString
                        Case Is > 0
                            Dim strVIDs As String() = New String(VIDs.GetUpperBound(0)) {}
                            VIDs.CopyTo(strVIDs, 0)
                            RechnenVID = " AND v.VID IN(" + String.Join(",", strVIDs) + ")"

                    End Select
                    If RechnenVID <> "" Then
                        sql += RechnenVID
                    End If

                ElseIf VergleichTyp <> clsVergleich.pvTyp.pvtNone Then
                    ' The type filter applies only when no VIDs are given. The recursive call
                    ' passes VIDs and pvtNone, so the type limits the search query and not the
                    ' reload.
                    sql += " and ProfilVergleichTyp=" & CType(VergleichTyp, Integer)
                End If
                If WhereClause <> "" Then
                    ' GROUP BY v.VID folds the several Merkmal rows of a Vergleich into one VID.
                    ' Unlike the Faehigkeiten list, list mode has no ORDER BY.
                    sql += " AND " & WhereClause & " GROUP BY v.VID"
                End If

                dataAdapter = New OracleDataAdapter()
                dataAdapter.SelectCommand = New OracleCommand( _
                  sql, Conn)
                dataAdapter.Fill(table)
                ' As for Faehigkeiten, only an unfiltered list is cut off. Over LieferungGrenze
                ' rows, an empty list flagged Ueberfuellt is returned.
                If IsNothing(VIDs) And WhereClause = "" Then
                    If table.Rows.Count > LieferungGrenze Then
                        Vergleiche.Ueberfuellt = True
                        Return Vergleiche
                    End If
                End If


                If WhereClause <> "" Then
                    VIDs = Array.CreateInstance(GetType(System.String), table.Rows.Count)

                    Dim i As Integer = 0

                    For Each pf As DataRow In table.Rows

                        VIDs.SetValue(pf(0).ToString, i)
                        i += 1
                    Next

                    If i > 0 Then
                        ' pvtNone keeps the type filter out of the reload, since the VIDs already
                        ' reflect it.
                        Return getLVergleiche(recht, VIDs, "", clsVergleich.pvTyp.pvtNone)
                    Else
                        Return Vergleiche
                    End If

                Else
                    For Each pf As DataRow In table.Rows
                        ' The Vergleich is created for the logged-in user, and it is keyed by VID
                        ' in the list.
                        Dim Vergleich As New clsVergleich(Benutzer)
                        Vergleich.State = clsBaseDbObject.ObjectState.osLoad
                        With pf
                            Vergleich.ID = CInt(.Item("VID"))
                            Vergleich.LProfil = CInt(clsConverter.nz(.Item("LProfil")))
                            Vergleich.RProfil = CInt(clsConverter.nz(.Item("RProfil")))

                            '' Verbesserung 20.05.2005: ProfilTyp für den Vergleich (Ähnlichkeitsvergleich bzw. Eignungs/Ein/Ausschluss-vergleich) speichern
                            Vergleich.profilVergleichTyp = CType(clsConverter.nz(.Item("profilVergleichTyp")), clsVergleich.pvTyp)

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
                            Vergleich.LProfilTyp = CType(clsConverter.nz(.Item("LProfilTyp")), clsProfil.ProfilTyp)
                            Vergleich.RProfilTyp = CType(clsConverter.nz(.Item("RProfilTyp")), clsProfil.ProfilTyp)
                            Vergleich.LBearbeiter = clsConverter.nz(.Item("LBearbeiter"), "").ToString
                            Vergleich.RBearbeiter = clsConverter.nz(.Item("RBearbeiter"), "").ToString
                            Vergleich.LGeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("LGeaendertAm")))
                            Vergleich.RGeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("RGeaendertAm")))
                            Vergleich.Stand = clsConverter.objektToDate(clsConverter.nz(.Item("Stand")))
                            Vergleich.Bemerkung = clsConverter.nz(.Item("Bemerkung"), "").ToString
                            Vergleich.ErstelltVon = clsConverter.nz(.Item("ErstelltVon"), "").ToString
                            Vergleich.ErstelltAm = clsConverter.objektToDate(clsConverter.nz(.Item("ErstelltAm")))
                            Vergleich.Rechte = CType(.Item("Recht"), ObjektRecht)
                            ' The left side reads the columns of its linked Anforderung when
                            ' LProfilTyp is ptAnforderung, and those of its linked Faehigkeit for
                            ' any other type. A missing or zero linked ID marks the link
                            ' lsUnavailable. A linked change date later than LGeaendertAm marks it
                            ' lsChanged; for example, LGeaendertAm of 1 March against a link
                            ' changed on 5 March gives lsChanged. Otherwise the link state is not
                            ' set here.
                            Select Case Vergleich.LProfilTyp
                                Case clsProfil.ProfilTyp.ptAnforderung
                                    If CInt(clsConverter.nz(.Item("LAID"), 0)) = 0 Then
                                        Vergleich.LLinkState = clsVergleich.linkState.lsUnavailable
                                    ElseIf clsConverter.objektToDate(clsConverter.nz(.Item("LAGeaendertAm"))) > Vergleich.LGeaendertAm Then
                                        Vergleich.LLinkState = clsVergleich.linkState.lsChanged
                                    End If
                                Case Else
                                    If CInt(clsConverter.nz(.Item("LFID"), 0)) = 0 Then
                                        Vergleich.LLinkState = clsVergleich.linkState.lsUnavailable
                                    ElseIf clsConverter.objektToDate(clsConverter.nz(.Item("LFGeaendertAm"))) > Vergleich.LGeaendertAm Then
                                        Vergleich.LLinkState = clsVergleich.linkState.lsChanged
                                    End If
                            End Select
                            ' The right side uses the same rule with the R columns and
                            ' RGeaendertAm.
                            Select Case Vergleich.RProfilTyp
                                Case clsProfil.ProfilTyp.ptAnforderung
                                    If CInt(clsConverter.nz(.Item("RAID"), 0)) = 0 Then
                                        Vergleich.RLinkState = clsVergleich.linkState.lsUnavailable
                                    ElseIf clsConverter.objektToDate(clsConverter.nz(.Item("RAGeaendertAm"))) > Vergleich.RGeaendertAm Then
                                        Vergleich.RLinkState = clsVergleich.linkState.lsChanged
                                    End If
                                Case Else
                                    If CInt(clsConverter.nz(.Item("RFID"), 0)) = 0 Then
                                        Vergleich.RLinkState = clsVergleich.linkState.lsUnavailable
                                    ElseIf clsConverter.objektToDate(clsConverter.nz(.Item("RFGeaendertAm"))) > Vergleich.RGeaendertAm Then
                                        Vergleich.RLinkState = clsVergleich.linkState.lsChanged
                                    End If
                            End Select
                            Vergleich.LizenzMELTENOR = clsConverter.nz(.Item("LizenzMELTENOR"), "").ToString
                            Vergleich.GeaendertVon = clsConverter.nz(.Item("GeaendertVon"), "").ToString
                            Vergleich.GeaendertAm = clsConverter.objektToDate(clsConverter.nz(.Item("GeaendertAm")))
                            ' Set last, after osLoad at the start, so the loaded fields do not
                            ' count as changes.
                            Vergleich.State = clsBaseDbObject.ObjectState.osNotModified
                            Vergleiche.add(Vergleich.ID, Vergleich)

                        End With
                    Next
                End If
            Finally
                dispose()
            End Try

            Return Vergleiche
        End Function

        ''' <summary>
        ''' Reads two tables, the profile's stored values (if any) and the full Merkmal catalogue,
        ''' and passes both to the overload getLMerkmale, together with the template that
        ''' getLMerkmaleTemplate builds from the catalogue.
        ''' </summary>
        Public Overrides Function getLMerkmale(ByVal Profil As clsProfil) As nornetia.Merkmale.clsLMerkmale

            Dim dataAdapter As OracleDataAdapter
            Dim BesitzerTyp As clsProfilBesitzer.ProfilBesitzerTyp
            ' A profile without a Besitzer counts as pbtUnknown, which falls into Case Else below
            ' and loads values by profile ID.
            If IsNothing(Profil.Besitzer) Then
                BesitzerTyp = clsProfilBesitzer.ProfilBesitzerTyp.pbtUnknown
            Else
                BesitzerTyp = Profil.Besitzer.Typ
            End If
            Try
                Dim sql As String
                Dim MerkmaleTable As New DataTable
                Dim ZielMerkmaleTable As DataTable
                Dim ZielMerkmaleView As DataView

                Dim LoadMerkmale As Boolean = True


                Select Case BesitzerTyp
                    ' Search profiles take their values from SMWerteVSEL by area, that is the
                    ' profile type. Those values are read only when the profile has a
                    ' MerkmalListe.
                    Case clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche
                        sql = "SELECT * FROM meltenor.SMWerteVSEL WHERE Bereich=" & CType(Profil.Typ, Integer)
                        LoadMerkmale = Not IsNothing(Profil.MerkmalListe)

                    Case Else
                        Select Case Profil.Typ
                            Case clsProfil.ProfilTyp.ptAnforderung
                                sql = "SELECT * FROM meltenor.MerkmaleAnfVSel WHERE AID="
                            Case clsProfil.ProfilTyp.ptFaehigkeit
                                sql = "SELECT * FROM meltenor.MerkmaleFaeVSel WHERE FID="
                            Case clsProfil.ProfilTyp.ptVergleich
                                sql = "SELECT * FROM meltenor.MerkmaleVerVSel WHERE VID="
                        End Select

                        ' Stored values exist only for a saved profile. An ID of 0 or less, such
                        ' as the -1 set by add, skips the value query.
                        LoadMerkmale = Profil.ID > 0
                        sql &= CStr(Profil.ID)
                End Select
                dataAdapter = New OracleDataAdapter(sql, Conn)

                ' Without loading, ZielMerkmaleView stays Nothing and is passed on as such. The
                ' view is sorted by MID before it is handed on.
                If LoadMerkmale Then
                    ZielMerkmaleTable = New DataTable
                    dataAdapter.Fill(ZielMerkmaleTable)
                    ZielMerkmaleTable.DefaultView.Sort = "MID"
                    ZielMerkmaleView = ZielMerkmaleTable.DefaultView
                End If

                ' The same adapter is reused by changing its command text. The first query has
                ' already been run, or was skipped, so only the catalogue query remains.
                sql = "SELECT * FROM MerkmaleVSel"
                dataAdapter.SelectCommand.CommandText = sql
                dataAdapter.Fill(MerkmaleTable)
                MerkmaleTable.DefaultView.Sort = "VaterMID"

                ' The catalogue is always read, whether or not values were loaded, and its view is
                ' sorted by VaterMID before getLMerkmaleTemplate receives it.
                Return getLMerkmale(Profil, getLMerkmaleTemplate(Profil, Nothing, MerkmaleTable.DefaultView), ZielMerkmaleView)
            Finally
                dispose()
            End Try

        End Function

        ''' <summary>
        ''' Reads a single Merkmal value of a profile. The profile type chooses the view, and the
        ''' profile ID and MID choose the row.
        ''' </summary>
        Public Overrides Function getMerkmalWert(ByVal Profil As nornetia.Profile.clsProfil, ByVal MID As Integer) As Object
            Dim sql As String
            Dim dataAdapter As OracleDataAdapter
            Dim WertTable As DataTable
            Try
                Select Case Profil.Typ
                    Case clsProfil.ProfilTyp.ptAnforderung
                        sql = "SELECT Wert FROM MerkmaleAnfVSel where AID="
                    Case clsProfil.ProfilTyp.ptFaehigkeit
                        sql = "SELECT Wert FROM MerkmaleFaeVSel where FID="
                    Case clsProfil.ProfilTyp.ptVergleich
                        sql = "SELECT Wert FROM MerkmaleVerVSel where VID="
                End Select
                sql &= Profil.ID & " AND MID=" & MID
                dataAdapter = New OracleDataAdapter(sql, Conn)
                WertTable = New DataTable
                dataAdapter.Fill(WertTable)

                ' No matching row returns Nothing. A row whose Wert is null returns DBNull.Value,
                ' as the DataTable holds it.
                If WertTable.Rows.Count = 0 Then Return Nothing
                Return WertTable.Rows(0).Item(0)
            Finally
                dispose()
            End Try

        End Function

        ''' <summary>
        ''' Returns True whenever save_XMWerte returns normally, so a failure can reach the caller
        ''' only as an exception.
        ''' </summary>
        Protected Overrides Function add_T(ByVal Profil As nornetia.Profile.clsProfil, ByVal LMerkmale As nornetia.Merkmale.clsLMerkmale) As Boolean

            save_XMWerte(Profil, LMerkmale)
            Return True


        End Function
        ''' <summary>
        ''' ID is set to -1 before save_Profil, so any ID the object carried is not passed on. An ID
        ''' of -1 is also what getLMerkmale treats as a profile without stored values.
        ''' </summary>
        Public Overrides Function add(ByVal profil As nornetia.Profile.clsProfil, ByVal LMerkmale As nornetia.Merkmale.clsLMerkmale) As Boolean

            profil.ID = -1
            save_Profil(profil, LMerkmale)
            Return True

        End Function
        ''' <summary>
        ''' Returns True whenever save_Profilbesitzer returns normally; only an exception reports a
        ''' failure.
        ''' </summary>
        Public Overrides Function add(ByVal ProfilBesitzer As nornetia.Profile.clsProfilBesitzer) As Boolean

            save_Profilbesitzer(ProfilBesitzer)
            Return True

        End Function

    End Class
End Namespace
