Option Strict Off
Option Explicit On 

Imports nornetia.Hilfsklassen
Imports nornetia.Profile
Imports nornetia.ObjektSuche
Imports nornetia.Benutzerverwaltung
Imports nornetia.Merkmale

Imports System.Web
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Timers

Namespace Datenbank
Partial Public Class clsDBAdapterAccess2002
	Inherits clsDbAdapter

	Partial Private Class DBWarteSchlangeItem
	End Class

	''' <summary>
	''' Komprimiert und verschlüsselt eine Access-Datenbank und ersetzt die 
	''' im Pfad angegebene Datenbank.
	''' </summary>
	Public Sub komprimieren()
		Const tmp As String = ".tmp"
		Dim dbtmp As String
		Dim engine As JRO.JetEngine

		dbtmp = Me.AccessPfad + tmp

		engine = New JRO.JetEngineClass

		If Dir(dbtmp) <> "" Then
			Kill(dbtmp)
		End If

		engine.CompactDatabase( _
		"Data Source=" + Me.AccessPfad + ";Jet OLEDB:Database Password=""" & Me.AccessPWD & """", _
		"Data Source=" + dbtmp + ";Jet OLEDB:Database Password=""" & Me.AccessPWD & """")

		Kill(Me.AccessPfad)
		Rename(dbtmp, Me.AccessPfad)

	End Sub


#Region " DBWarten-Liste, ... "
	Private ReadOnly Property DBWarteSchlange() As ArrayList
		Get
			If Not IsNothing(_DBWarteSchlange) Then Return _DBWarteSchlange
			If IsNothing(Benutzer) Then Return Nothing
			If IsNothing(Benutzer.App) Then Return Nothing
			If IsNothing(Benutzer.App("DBWarteSchlange")) Then
				Benutzer.App("DBWarteSchlange") = New ArrayList
				_DBWarteSchlange = Benutzer.App("DBWarteSchlange")
			End If
			Return Benutzer.App("DBWarteSchlange")
		End Get
	End Property
	''' <summary>
	''' Erzeugt ein DBWarteItem.
	''' </summary>
	Private Sub createDBWarteItem()
		DBWarteItem = New DBWarteSchlangeItem
	End Sub

	Public Overrides Sub Dispose()
		deleteDBWarteItem()
		MyBase.Dispose()
	End Sub
	Private Sub deleteDBWarteItem()
		Dim AppVorhanden As Boolean = False
		If IsNothing(DBWarteSchlange) Then Exit Sub
		If IsNothing(DBWarteItem) Then Exit Sub

		If Not IsNothing(Benutzer) Then
			If Not IsNothing(Benutzer.App) Then
				AppVorhanden = True
			End If
		End If

		If AppVorhanden Then
			Try
				Benutzer.App.Lock()
				DBWarteSchlange.Remove(DBWarteItem)
			Catch
			Finally
				Benutzer.App.UnLock()
			End Try
		Else
			Try
				DBWarteSchlange.Remove(DBWarteItem)
			Catch
			End Try
		End If

	End Sub

	''' <summary>
	''' Get-Wrapper für eine einfache Eigenschaft.
	''' </summary>
	Private ReadOnly Property DBWarteSchlange(ByVal index As Int32) As DBWarteSchlangeItem
		Get
			Return DBWarteSchlange().Item(index)
		End Get
	End Property

	Private Sub warten()
		' Ohne Application (Benutzer.App) gibt es keine gemeinsame Warteschlange, auf niemanden ist zu warten.
		If IsNothing(DBWarteSchlange) Then Exit Sub
		Using warteTimer As New Timers.Timer()
			warteTimer.Interval = 2
			DBWarteItem.Start = Now
			Try
				Benutzer.App.Lock()
				DBWarteSchlange.Add(DBWarteItem)
			Finally
				Benutzer.App.UnLock()
			End Try
			While True
				If DBWarteSchlange(0) Is DBWarteItem Then Exit While
				If Now.Subtract(DBWarteSchlange(0).Start).Minutes > 5 Then
					Try
						Benutzer.App.Lock()
						DBWarteSchlange.RemoveAt(0)
					Finally
						Benutzer.App.UnLock()
					End Try
				Else
					warteTimer.Enabled = True
					If Now.Subtract(DBWarteItem.Start).Minutes > 5 Then
						Try
							Benutzer.App.Lock()
							DBWarteSchlange.Remove(DBWarteItem)
						Finally
							Benutzer.App.UnLock()
						End Try
						Exit While
					End If
				End If
				If DBWarteSchlange.Count = 0 Then
					Exit While
				End If
			End While
		End Using
	End Sub

#End Region

#Region " Datenbankverbindung öffnen, Ausführen und schließen "
	''' <summary>
	''' Stellt Kontakt zur Datenbank her.
	''' </summary>
	Protected Overrides Function open() As Boolean
		Dim erg As Boolean = False

		If _Verbindung.State <> ConnectionState.Open Then
			_Verbindung.Open()
		End If
		erg = True

		Return erg
	End Function

	Protected Overrides Function doSql(ByVal sql As String) As Integer
		Dim c As OleDbCommand = New OleDbCommand(sql, Conn)
		c.CommandType = CommandType.Text
		Try
			Return c.ExecuteNonQuery
		Finally
			c.Dispose()
		End Try
	End Function

	Protected Overrides Function doSql_T(ByVal sql As String) As Integer
		Dim c As OleDbCommand = New OleDbCommand(sql, Conn, Trans)
		Try
			Return c.ExecuteNonQuery
		Finally
			c.Dispose()
		End Try
	End Function

	Protected Overrides Function doSqlScalar_T(ByVal sql As String) As String
		Dim c As OleDbCommand = New OleDbCommand(sql, Conn, Trans)
		Try
			Return clsConverter.dataToString(c.ExecuteScalar)
		Finally
			c.Dispose()
		End Try
	End Function
#End Region

#Region " IDB-DBMS-spezifische Funktionen "
	''' <summary>
	''' Liest die Branchen-Liste.
	''' </summary>
	''' <returns>DataTable</returns>
	Public Overrides Function getDTBranchen() As DataTable
		Try
			Dim select_Sql As String = "SELECT Branche FROM Branchen ORDER BY Branche"

			Dim cmd As New OleDb.OleDbCommand(select_Sql, Conn)
			cmd.CommandType = CommandType.Text
			Dim da As New OleDb.OleDbDataAdapter(cmd)
			Dim DS As New DataSet
			da.Fill(DS, "Branchen")
			Dim DT As DataTable = DS.Tables("Branchen")

			Return DT
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Wandelt ein Id in eine 4-Byte Ganzzahl 
	''' </summary>
	''' <param name="id">die ID-Name: z.B. PID, FID, AID, IID,</param>
	''' <returns>Die aktuelle ID</returns>
	Protected Overrides Function getID(ByVal id As String) As Integer
		Dim sql As String
		Dim c As OleDbCommand
		Try
			startTransaction()

			sql = "UPDATE ident SET ident=ident+1 WHERE Tabelle=?"
			c = New OleDbCommand(sql, Conn)
			c.Transaction = Trans
			c.CommandType = CommandType.Text
			c.Parameters.AddWithValue("Tabelle", If(id, ""))
			c.ExecuteNonQuery()
			sql = "SELECT Ident FROM Ident WHERE Tabelle=?"
			c.CommandText = sql

			'Liefert wie gewünscht die Identität, d.h. den höchsten benutzten Wert zurück
			Dim Iwert As Integer = c.ExecuteScalar

			Trans.Commit()

			Return Iwert

		Catch ex As Exception
			Trans.Rollback()
			Throw ex
		Finally
			c.Dispose()
		End Try
	End Function

	''' <summary>
	''' Bestimmt den Objekttyp mit der vorgegebenen ID
	''' </summary>
	''' <param name="rid">Die ID</param>
	''' <returns>
	''' Den typ oder 'meltenorOTUnbekannt' wenn das Objekt nicht existiert
	''' </returns>
	Protected Overrides Function getTypFromRID_T(ByVal rid As Integer) As meltenorObjektTyp
		Dim Sql As String 'Der anzuwendende Sql-Befehl
		'Feststellen ob es sich bei der RID um eine AnforderungsID handelt
		Sql = "SELECT count(AID) FROM Anforderungen WHERE AID=" + rid.ToString
		If CInt(doSqlScalar_T(Sql)) = 1 Then Return meltenorObjektTyp.meltenorOTAnforderung
		'Feststellen ob es sich bei der RID um eine FähigkeitsID handelt
		Sql = "SELECT count(FID) FROM Faehigkeiten WHERE FID=" + rid.ToString
		If CInt(doSqlScalar_T(Sql)) = 1 Then Return meltenorObjektTyp.meltenorOTFaehigkeit
		'Feststellen ob es sich bei der RID um eine Vergleich handelt
		Sql = "SELECT count(VID) FROM Vergleiche WHERE VID=" + rid.ToString
		If CInt(doSqlScalar_T(Sql)) = 1 Then Return meltenorObjektTyp.meltenorOTVergleich
		'Feststellen ob es sich bei der RID um eine Firma handelt
		Sql = "SELECT count(FIID) FROM Firmen WHERE FIID=" + rid.ToString
		If CInt(doSqlScalar_T(Sql)) = 1 Then Return meltenorObjektTyp.meltenorOTFirma
		'Feststellen ob es sich bei der RID um eine Klienten handelt
		Sql = "SELECT count(KID) FROM Klienten WHERE KID=" + rid.ToString
		If CInt(doSqlScalar_T(Sql)) = 1 Then Return meltenorObjektTyp.meltenorOTKlient
		Return meltenorObjektTyp.meltenorOTUnbekannt
	End Function
#End Region

#Region " Ordnerstruktur lesen etc. "
	''' <summary>
	''' Liest die <see cref="clsTreeNode">Ordner</see> des aktuellen 
	''' <see cref="clsBenutzer">Benutzers</see>.
	''' </summary>
	''' <returns>Wurzel des Order-TreeView!!</returns>
	''' <remarks>
	''' Liest sowohl Systemordner als auch private Ordner. 
	''' </remarks>
	Public Overrides Function getOrdner() As clsTreeNode
		Dim go As OleDbDataAdapter = New OleDbDataAdapter
		'Zuerst bereinigen wir den Ordnerbaum (falls nötig)
		'Systemordner für alle werden vom System automatisch angelegt
		'Privat-Ordner von anderen Benutzer sind für mich nicht zugänglich/sichtbar

		Try
			Dim Sql As String
			Dim O As clsTreeNode
			Dim iSql As Integer

			Sql = "DELETE FROM Ordnerstruktur AS O"
			Sql = Sql & " WHERE O.Typ<>'O' AND O.BID=" & Benutzer.BID.ToString
			Sql = Sql & "   AND O.ObjektID NOT IN (SELECT R.RID FROM Rechte AS R "
			Sql = Sql & "                          WHERE R.BID=" & Benutzer.BID.ToString & ")"
			iSql = Me.doSql(Sql)

			'Die Ordnerstruktur wird eingelesen.
			Sql = "SELECT * FROM Ordnerstruktur WHERE BID=" & Benutzer.BID.ToString
			go.SelectCommand = New OleDbCommand(Sql, Conn)
			go.SelectCommand.CommandType = CommandType.Text

			Dim DT As New DataTable
			go.Fill(DT)

			'Jetzt suche ich die Wurzel des Baumes
			Dim DRs() As DataRow = DT.Select("VaterOSID=0")
			If DRs.Length = 1 Then
				Dim R As DataRow
				R = DRs(0)
				O = New clsTreeNode(R.Item("osid"), True)

				O.VaterOSID = 0
				O.Bezeichnung = clsConverter.dataToString(R.Item("Bezeichnung"))
				O.Typ = "O"
				O.ObjektID = 0

				Me.getChildren(O, DT)
				O.resetChangedStatus()
			Else
				'Es existiert noch kein Root-Knoten - das hat Auswirkungen bei der Funktion saveOrdner
				O = New clsTreeNode(-1, True)
				O.VaterOSID = 0
				O.Bezeichnung = "Root"
				O.Typ = "O"
				O.ObjektID = 0
			End If

			openFolder(O, DT)

			Return O
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Öffnet alle Knoten, die als offen markiert sind.
	''' </summary>
	''' <param name="r">Knoten, der zu öffnen ist, dessen Kinder zu öffnen sind.</param>
	''' <param name="dt">DataTable, die daraufhin zu überprüfen ist.</param>
	Private Sub openFolder(ByVal r As clsTreeNode, ByRef dt As DataTable)
		Dim DRs() As DataRow = dt.Select("status=1")
		Dim DR As DataRow
		For Each DR In DRs
			r.OpenTree(DR("OSID"))
		Next
	End Sub
	''' <summary>
	''' Holt rekursiv alle Ordnerkinder in der dt-Tabelle
	''' </summary>
	''' <param name="node">Der Elternknoten</param>
	''' <param name="dt">Eine Tabelle, mit dem Ordnerstruktur enthalten ist.</param>
	Public Overrides Sub getChildren(ByRef node As clsTreeNode, ByRef dt As DataTable)
		Dim DRs() As DataRow = dt.Select("VaterOSID=" & node.OSID.ToString)
		If DRs.Length > 0 Then
			For Each DR As DataRow In DRs
				Select Case Trim(DR("Typ"))
					Case "O"
						Dim N As New clsTreeNode(DR("OSID"))

						N.VaterOSID = _
						node.OSID
						N.Bezeichnung = clsConverter.dataToString(DR("Bezeichnung"))
						N.Typ = "O"
						N.ObjektID = 0

						If DR("Status") = 1 Then
							node.OpenTree(DR("OSID"))
						Else
							node.CloseTree(DR("OSID"))
						End If

						getChildren(N, dt)
						node.AddNode(N)
					Case Else
						Dim N As New clsTreeItem(DR("OSID"))
						N.Typ = clsConverter.dataToString(DR("Typ"))
						N.ObjektID = DR("ObjektID")
						N.VaterOSID = _
						node.OSID
						N.Bezeichnung = clsConverter.dataToString(DR("Bezeichnung"))

						Dim Lesbar As Boolean = False

						Select Case Trim(N.Typ)
							Case "Fi"
								Dim Firma As clsFirma = getFirma(ObjektRecht.orLESEN, N.ObjektID)
								If Not IsNothing(Firma) Then
									N.Bezeichnung = Firma.Anzeige
									Lesbar = True
								End If
							Case "A"
								Dim Anforderung As clsAnforderung = getAnforderung(ObjektRecht.orLESEN, N.ObjektID)
								If Not IsNothing(Anforderung) Then
									N.Bezeichnung = Anforderung.Anzeige
									Lesbar = True
								End If
							Case "K"
								Dim Klient As clsKlient = getKlient(ObjektRecht.orLESEN, N.ObjektID)
								If Not IsNothing(Klient) Then
									N.Bezeichnung = Klient.Anzeige
									Lesbar = True
								End If
							Case "F"
								Dim Faehigkeit As clsFaehigkeit = getFaehigkeit(ObjektRecht.orLESEN, N.ObjektID)
								If Not IsNothing(Faehigkeit) Then
									N.Bezeichnung = Faehigkeit.Anzeige
									Lesbar = True
								End If
							Case "V"
								Dim Vergleich As clsVergleich = getVergleich(ObjektRecht.orLESEN, N.ObjektID)
								If Not IsNothing(Vergleich) Then
									N.Bezeichnung = Vergleich.Anzeige
									Lesbar = True
								End If
						End Select
						If Lesbar Then node.AddNode(N)
				End Select
			Next
		End If
	End Sub

	''' <summary>
	''' Speichert die Ordnerstruktur des aktuellen Benutzers in der Datenbank.
	''' </summary>
	''' <param name="dt">Die Datentabelle mit der Ordnerstruktur.</param>
	''' <remarks>
	''' Alle vorhandenen Ordnerstrukturdaten werden gelöscht und neu geschrieben. 
	''' Es wird angenommen, dass die Ordnerstruktur damit vollständig vorliegt. 
	''' </remarks>
	Public Overrides Sub saveOrdner(ByVal dt As DataTable)
		dt.Columns.Add("BID", GetType(System.Int64))

		'Aufgrund von DeleteKommandos, die wegen Integritätsverletzungen nicht ausgeführt werden können, muss die Änderungsliste 
		'Root-Knoten zuerst eintragen
		For Each DR As DataRow In dt.Rows
			Dim loscid As Int32 = DR("OSID")
			DR("BID") = Benutzer.BID
			If loscid > 0 Then Continue For
			DR("OSID") = getID("OSID")

			Dim DRs() As DataRow = dt.Select("VaterOSID = " + loscid.ToString)
			For Each DR1 As DataRow In DRs
				DR1("VaterOSID") = DR("OSID")
			Next
		Next

		'Alle Ordnerstrukturdaten des einen Benutzers anfassen!!!
		Dim retCode As Integer
		Try
			startTransaction()
			Dim da As New OleDbDataAdapter
			Dim Sql As String = "DELETE * FROM Ordnerstruktur WHERE BID = " & Benutzer.BID.ToString
			da.SelectCommand = New OleDbCommand(Sql, Conn, Trans)
			da.SelectCommand.ExecuteNonQuery()

			Dim tdt As DataTable = New DataTable
			da.SelectCommand.CommandText = "SELECT * FROM Ordnerstruktur WHERE OSID=-1"
			da.SelectCommand.Transaction = Trans
			da.Fill(tdt)
			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
			da.InsertCommand = cb.GetInsertCommand()
			da.InsertCommand.Transaction = Trans
			tdt = dt
			da.Update(tdt)
			Sql = "DELETE FROM Ordnerstruktur AS O"
			Sql = Sql & " WHERE O.Typ<>'O' AND O.BID=" & Benutzer.BID.ToString
			Sql = Sql & "   AND O.ObjektID NOT IN (SELECT R.RID FROM Rechte AS R "
			Sql = Sql & "                          WHERE R.BID=" & Benutzer.BID.ToString & ")"
			retCode = doSql_T(Sql)
			Trans.Commit()
		Catch ex As Exception
			Trans.Rollback()
			Throw ex
		Finally
			Dispose()
		End Try

	End Sub
#End Region

#Region " Rechteverwaltung auf Datenbankebene "
	Public Overrides Sub addRecht_T(ByVal rid As Integer, ByVal bid As Integer, _
	  ByVal recht As ObjektRecht)
		Dim sql As String
		sql = "INSERT INTO Rechte (RID,BID,Recht)"
		sql = sql & "VALUES(" & rid.ToString & "," & bid.ToString & "," & CType(recht, Integer).ToString & ")"
		doSql_T(sql)
	End Sub
	Public Overrides Sub deleteRecht_T(ByVal rid As Integer, ByVal bid As Integer)
		Dim sql As String = "DELETE FROM Rechte WHERE RID=" & rid.ToString & " AND BID=" & bid.ToString
		doSql_T(sql)
	End Sub
	Public Overrides Sub saveRecht_T(ByVal rid As Integer, ByVal bid As Integer, _
	  ByVal recht As ObjektRecht)
		Dim sql As String = "UPDATE RECHTE SET Recht=" & CType(recht, Integer).ToString
		sql = sql & " WHERE rid =" & rid.ToString & " And bid= " & bid.ToString
		doSql_T(sql)
	End Sub

	Public Overrides Function getRecht_T(ByVal rid As Integer, ByVal bid As Integer) As ObjektRecht
		Dim sql As String = "SELECT Recht FROM Rechte WHERE RID=" & rid.ToString & " AND " & _
				"BID=" & bid.ToString
		Dim c As OleDbCommand = New OleDbCommand(sql, Conn, Trans)
		Try
			Dim ergInt As Integer = CInt(c.ExecuteScalar)

			If ergInt > 0 Then
				Return CType(ergInt, ObjektRecht)
			Else
				Return ObjektRecht.orKEIN
			End If
		Finally
			c.Dispose()
		End Try
	End Function

	Private Function getMyRecht(ByVal rid As Integer) As ObjektRecht
		Return getRecht(rid, Benutzer.ID)
	End Function

	Private Function getRecht(ByVal rid As Integer, ByVal bid As Integer) As ObjektRecht
		Dim c As OleDbCommand
		Try
			Dim sql As String = "SELECT Recht FROM Rechte WHERE RID=" & rid.ToString & " AND " & _
					"BID=" & bid.ToString
			c = New OleDbCommand(sql, Conn)
			Dim ergInt As Integer = CInt(c.ExecuteScalar)

			If ergInt > 0 Then
				Return CType(ergInt, ObjektRecht)
			Else
				Return ObjektRecht.orKEIN
			End If
		Finally
			c.Dispose()
		End Try
	End Function


	Public Overrides Function anzahlRecht_T(ByVal rid As Integer, ByVal recht As ObjektRecht) As Integer
		Dim sql As String = "SELECT count(Recht) as c FROM Rechte WHERE RID=" & rid.ToString & " AND " & _
		  "Recht=" & CStr(recht)
		Dim c As OleDbCommand
		Try
			c = New OleDbCommand(sql, Conn, Trans)
			Dim ergInt As Integer = CInt(c.ExecuteScalar)
			Return ergInt
		Finally
			c.Dispose()
		End Try
	End Function

	Public Overrides Sub setRechteBeispielprofile()
		'Für alle Benutzer
		Dim Sql As String = "INSERT INTO Rechte"
		Sql = Sql & "(Rid,bid,recht)"
		Sql = Sql & "SELECT R.RID, b.bid as bid, 1 As Recht"
		Sql = Sql & "  FROM Rechte AS R INNER JOIN Anforderungen AS A ON R.RID = A.AID, benutzer b"
		Sql = Sql & " WHERE A.FIID=0 AND R.BID=" & Benutzer.BID.ToString & " AND R.Recht=4 AND"
		Sql = Sql & "   NOT EXISTS (SELECT r2.rid "
		Sql = Sql & "                 FROM Anforderungen AS a2 INNER JOIN Rechte AS r2 ON a2.AID = r2.RID  "
		Sql = Sql & "                WHERE r2.rid=r.rid and r2.bid=b.bid and a2.fiid=0)"
		doSql(Sql)
	End Sub

	Private Sub setRechteBeispielprofile_T()
		'Für alle Benutzer
		Dim Sql As String = "INSERT INTO Rechte"
		Sql = Sql & "(Rid,bid,recht)"
		Sql = Sql & "SELECT R.RID, b.bid as bid, 1 As Recht"
		Sql = Sql & "  FROM Rechte AS R INNER JOIN Anforderungen AS A ON R.RID = A.AID, benutzer b"
		Sql = Sql & " WHERE A.FIID=0 AND R.BID=" & Benutzer.BID.ToString & " AND R.Recht=4 AND"
		Sql = Sql & "   NOT EXISTS (SELECT r2.rid "
		Sql = Sql & "                 FROM Anforderungen AS a2 INNER JOIN Rechte AS r2 ON a2.AID = r2.RID  "
		Sql = Sql & "                WHERE r2.rid=r.rid and r2.bid=b.bid and a2.fiid=0)"
		doSql_T(Sql)
	End Sub

	''' <summary>
	''' Erzeugt eine <see cref="clsRechteverwaltung">Rechteverwaltung für ein einzelnes Objekt</see>
	''' </summary>
	''' <param name="bid">Die BenutzerID</param>
	''' <param name="rid">Die Objekt-ID, -1 für eine Mehrfachbearbeitung.</param>
	''' <param name="ridliste">Eine RidListe, bei einer Mehrfachbearbeitung, oder "" falls nur rid von Bedeutung ist.</param>
	''' <returns>Die Rechteverwaltung oder Nothing, falls ein Fehler auftritt.</returns>
	Public Overrides Function getRechtverwaltung(ByVal bid As Integer, ByVal rid As Integer, ByVal ridliste As String) As clsRechteverwaltung
		Dim RV As clsRechteverwaltung
		Try
			startTransaction()
			RV = getRechtverwaltung_T(bid, rid, ridliste)
			Trans.Commit()
			Return RV
		Catch ex As Exception
			Trans.Rollback()
			Throw
		Finally
			Dispose()
		End Try
	End Function

	Protected Overrides Function getRechtverwaltung_T(ByVal bid As Integer, _
				ByVal rid As Integer, ByVal ridliste As String) As clsRechteverwaltung
		Dim da As OleDbDataAdapter = New OleDbDataAdapter

		Try
			Dim Sql As String
			If rid = -1 Then
				Sql = "SELECT B.BID AS BID, (b.Zuname & "", "" & b.Vorname & IIf(B.Institution Is Not Null,"", "" & b.Institution)) AS Benutzer, "

				Sql = Sql & "  IIF(bid=" & bid.ToString & ",4,-1) AS Recht"
				Sql = Sql & " FROM Benutzer B "
			Else
				Sql = "SELECT B.BID AS BID, (b.Zuname & "", "" & b.Vorname & IIf(B.Institution Is Not Null,"", "" & b.Institution)) AS Benutzer, "

				Sql = Sql & " (SELECT Recht FROM Rechte R WHERE R.BID=B.BID AND RID=" & rid.ToString & ") AS Recht"
				Sql = Sql & " FROM Benutzer B "
			End If
			da.SelectCommand = New OleDbCommand(Sql, Conn, Trans)
			Dim DS As New DataSet
			da.Fill(DS, "BenutzerRechte")
			Dim dt As New DataTable
			dt = DS.Tables("BenutzerRechte")
			Dim DC(1) As DataColumn
			DC(0) = dt.Columns.Item("BID")
			dt.PrimaryKey = DC
			Dim DR As DataRow
			For Each DR In dt.Rows
				If IsDBNull(DR.Item("Recht")) Then _
					DR.Item("Recht") = ObjektRecht.orKEIN
			Next
			If rid = -1 Then
				Return (New clsRechteverwaltung(bid, ridliste, dt))
			Else
				Return (New clsRechteverwaltung(bid, rid, dt))
			End If
		Finally
			da.Dispose()
		End Try
	End Function

	''' <summary>
	''' Speichert Rechte aus der Rechteverwaltung.
	''' </summary>
	''' <param name="rv">Die dazu benötigte Rechteverwaltung.</param>
	''' <remarks>
	''' Der Benutzer muss selbst Besitzer des Objekts sein, 
	''' </remarks>
	Public Overrides Function saveRechtverwaltung(ByVal rv As clsRechteverwaltung) As Boolean
		Dim ridi As Integer
		Try
			startTransaction()
			If rv.rid = -1 Then
				Dim ridliste() As String = rv.ridListe.Split(CChar(";"))
				For ridi = 0 To ridliste.GetUpperBound(0)
					saveRechtverwaltungRID_T(CInt(ridliste(ridi)), rv)
				Next
			Else
				saveRechtverwaltungRID_T(rv.rid, rv)
			End If
			Trans.Commit()
			Return True
		Catch ex As Exception
			Trans.Rollback()
			Throw New clsMeltenorException(ex.Message)
		Finally
			Dispose()
		End Try
	End Function
	''' <summary>
	''' Speichert <see cref="clsRechteverwaltung">Rechte zu einem Objekt</see>
	''' </summary>
	''' <param name="rid">Die Objekt-ID</param>
	''' <param name="rv">Die Rechteverwaltung zum Objekt</param>
	Private Sub saveRechtverwaltungRID_T(ByVal rid As Integer, ByVal rv As clsRechteverwaltung)
		If Not clsBaseDbObject.isBesitzer(getRecht_T(rid, Benutzer.BID)) Then Throw New clsMeltenorException("FMRechteverletzung")

		Dim Recht As ObjektRecht

		For Each DR As DataRow In rv.RechteTable.Rows
			Dim tbid As Integer = DR.Item("bid")
			Recht = getRecht_T(rid, tbid)

			If CInt(DR.Item("Recht")) > -1 Then
				If CInt(DR.Item("Recht")) <> Recht Then
					If clsBaseDbObject.darfSehen(CType(DR.Item("Recht"), ObjektRecht)) _
					 And Not clsBaseDbObject.darfSehen(Recht) Then
						addRecht_T(rid, tbid, CType(DR.Item("Recht"), ObjektRecht))
					End If
					If Not clsBaseDbObject.darfSehen(CType(DR.Item("Recht"), ObjektRecht)) _
					 And clsBaseDbObject.darfSehen(Recht) Then
						deleteRecht_T(rid, tbid)
					End If
					If clsBaseDbObject.darfSehen(CType(DR.Item("Recht"), ObjektRecht)) _
					 And clsBaseDbObject.darfSehen(Recht) Then
						saveRecht_T(rid, tbid, CType(DR.Item("Recht"), ObjektRecht))
					End If
				End If
			End If
		Next

		'Jetzt setzen wir die Rechte der abhängigkeiten und korrigieren eventuell bei der eigenen...
		setzteAbhaengigkeiten(rid, rv)
	End Sub
	''' <summary>
	''' Setzt die Rechte in den Fremdhängigkeiten.
	''' </summary>
	''' <param name="rid">Die RID, deren Rechte geändert wurden.</param>
	''' <param name="rv">Die RechteVerwaltung mit den (geänderten) Rechten.</param>
	''' <remarks>
	''' Diese Funktion versucht, die Rechte in Features/Sichten abhängigen Datensätzen 
	''' so zu modifizieren, dass eine Sicht möglich ist.
	''' </remarks>
	Private Sub setzteAbhaengigkeiten(ByVal rid As Integer, ByVal rv As clsRechteverwaltung)
		Dim ot As meltenorObjektTyp = _
				getTypFromRID_T(rid)

		If ot = meltenorObjektTyp.meltenorOTFirma Or ot = meltenorObjektTyp.meltenorOTKlient Then Exit Sub

		'Zuerst die Vergleiche
		Dim fremdid(4) As Integer
		Dim i As Integer

		Me.getAbhaengigeIDs(fremdid, rid, ot)

		For i = 1 To 4
			If fremdid(i) <> -1 Then
				If clsBaseDbObject.isBesitzer(getRecht_T(fremdid(i), Benutzer.BID)) Then
					'Zuerst holen wir uns die Rechtverwaltung des abhängigen...
					Dim fRV As clsRechteverwaltung = getRechtverwaltung_T(Benutzer.BID, fremdid(i), "")
					'Jetzt setzen wir die Rechte in Abhängigkeiten und speichern diese dann...
					setzeRechteInAbhaengigkeit(rv, fRV)
					'Und speichern die korrigierten Rechte ab.
					saveRechtverwaltungRID_T(fremdid(i), fRV)
				End If
			End If
		Next
	End Sub
	''' <summary>
	''' Liest die mit der id verbundenen abhängigen ob die ot bekannt ist.
	''' </summary>
	''' <param name="id">Ein Array von IDs, in der Größe der maximalen Anzahl der abhängigen Typen.
	'''     Der Erste Wert ist nicht belegt.
	'''  Typen sind:	1= Vergleich-Linkes-Profil
	''' 				2= Vergleich-Rechtes-Profil
	'''     			3= Anforderungssatz
	'''     			4= FähigkeENtssatz.
	''' 	id() Wert = -1, wenn hierzu kein Vergleich geschlossen wurde.</param>
	''' <param name="rid">Die RID</param>
	''' <param name="ot">Der Objekttyp</param>
	Private Sub getAbhaengigeIDs(ByVal id() As Integer, ByVal rid As Integer, ByVal ot As meltenorObjektTyp)
		Dim i As Integer
		For i = 1 To 4
			id(i) = -1
		Next

		Dim Sql As String

		Select Case ot
			Case meltenorObjektTyp.meltenorOTVergleich
				Sql = "SELECT LProfil FROM Vergleiche WHERE VID=" + rid.ToString
				id(1) = CInt(doSqlScalar_T(Sql))

				Sql = "SELECT RProfil FROM Vergleiche WHERE VID=" + rid.ToString
				id(2) = CInt(doSqlScalar_T(Sql))

				If getTypFromRID_T(id(1)) = meltenorObjektTyp.meltenorOTAnforderung Then
					Sql = "SELECT FIID FROM Anforderungen WHERE AID=" + id(1).ToString
					id(3) = CInt(doSqlScalar_T(Sql))
				ElseIf getTypFromRID_T(id(1)) = meltenorObjektTyp.meltenorOTFaehigkeit Then
					Sql = "SELECT KID FROM Faehigkeiten WHERE FID=" + CStr(id(1))
					id(4) = CInt(doSqlScalar_T(Sql))
				End If
				If getTypFromRID_T(id(2)) = meltenorObjektTyp.meltenorOTAnforderung Then
					Sql = "SELECT FIID FROM Anforderungen WHERE AID=" + id(2).ToString
					id(3) = CInt(doSqlScalar_T(Sql))
				ElseIf getTypFromRID_T(id(2)) = meltenorObjektTyp.meltenorOTFaehigkeit Then
					Sql = "SELECT KID FROM Faehigkeiten WHERE FID=" + id(2).ToString
					id(4) = CInt(doSqlScalar_T(Sql))
				End If
			Case meltenorObjektTyp.meltenorOTAnforderung
				Sql = "SELECT FIID FROM Anforderungen WHERE AID=" + rid.ToString
				id(3) = CInt(doSqlScalar_T(Sql))
			Case meltenorObjektTyp.meltenorOTFaehigkeit
				Sql = "SELECT KID FROM Faehigkeiten WHERE FID=" + rid.ToString
				id(4) = CInt(doSqlScalar_T(Sql))
		End Select
	End Sub
	''' <summary>
	''' Setzte in rvAbhaengig alle Rechte aus rvBasis, 
	''' die bisher dort an vorhanden sind.
	''' </summary>
	Private Sub setzeRechteInAbhaengigkeit(ByVal rvBasis As clsRechteverwaltung, ByVal rvAbhaengig As clsRechteverwaltung)
		Dim tBid As Integer
		For Each DR As DataRow In rvBasis.RechteTable.Rows
			If CInt(DR.Item("Recht")) > 0 Then
				tBid = DR.Item("BID")
				If (rvAbhaengig.getRecht(tBid)) = ObjektRecht.orKEIN Then
					rvAbhaengig.setRecht(tBid, ObjektRecht.orLESEN)
				End If
			End If
		Next
	End Sub
#End Region

	Public Overrides Sub logout()
	End Sub

#Region " Login "
	''' <summary>
	''' Ändert bei einem BenutzerZiel das Kennwort,
	''' wenn er sich aktuell noch in ZielDB befindet.
	''' </summary>
	''' <param name="KennwortNeu">Das nullte, neue, aktuelle Kennwort.</param>
	''' <param name="kennwortAlt">Das erste, alte Kennwort.</param>
	Public Overrides Function loginAendern(ByVal KennwortNeu As String, ByVal kennwortAlt As String) As Boolean
		Try
			Dim Erfolg As Boolean = False

			'Erst mal das Kennwort überprüfen
			If Not (Benutzer.Kennwort.gleich(kennwortAlt)) Then _
				Throw New clsMeltenorException("FMKennwortIstFalsch")

			If KennwortNeu = kennwortAlt Then _
				Throw New clsMeltenorException("FMAltesUndNeuesKennwortSindGleich")

			If Not (Benutzer.kennwortKomplexGenug(KennwortNeu)) Then
				Throw New clsMeltenorException("FMKennwortEntsprichtDenKomplexAnforderungenNicht")
			End If

			'Zuerst die Datenbankzugriffe vorbereiten
			Dim da As New OleDbDataAdapter
			Dim DS As DataSet
			Dim cb As OleDbCommandBuilder
			Dim Sql As String
			Sql = "select * from Benutzer where BenutzerID=?"
			da.SelectCommand = New OleDbCommand(Sql, Conn)
			da.SelectCommand.Parameters.AddWithValue("BenutzerID", If(Benutzer.BenutzerID, ""))
			cb = New OleDbCommandBuilder(da)
			da.UpdateCommand = cb.GetUpdateCommand

			'Jetzt lesen wir nur einen Datensatz. Das Objekt wird nicht automatisch wieder freigegeben.
			'  Das selbe ist mit unserem da (DataAdapter) der Fall.
			DS = New DataSet()
			If da.Fill(DS, "Benutzer") < 1 Then _
				Throw New clsMeltenorException("FMBenutzerExistiertNicht")

			Benutzer.Kennwort.Wert = KennwortNeu

			'Das neue Kennwort wird gespeichert.
			DS.Tables("Benutzer").Rows(0).Item("kennwort") = Benutzer.Kennwort.Hash

			'Den geänderten DataSet schreiben wir zurück.
			da.Update(DS, "Benutzer")

			Benutzer.State = clsBaseDbObject.ObjectState.osNotModified

			Erfolg = True

			Return Erfolg
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Funktion zum Login eines <see cref="clsBenutzer">Benutzers</see>.
	''' </summary>
	''' <param name="LoginInfo">Ein <see cref="clsDbAdapter.strLoginInfo">strLoginInfo</see>-Datentyp </param>
	''' <remarks>
	''' Ein erfolgreicher Login ist Voraussetzung für jede weiteren Datenbankabfrage.
	''' Bei der Buchung kann die Lizenz-Software übergeben werden. Wenn sie nicht übergeben wird, muss
	''' die aktuelle, bereits gebuchte, lesbar sein.
	''' </remarks>
	Public Overrides Function login(ByVal LoginInfo As clsDbAdapter.strLoginInfo) As clsBenutzer
		Try
			Try
				'Als erstes prüfen wir auf die übergebenen Logindaten
				If LoginInfo.BenutzerID = "" Then
					Throw New clsMeltenorException("FMBenutzerIDFehlt")
				ElseIf LoginInfo.Kennwort = "" Then
					Throw New clsMeltenorException("FMKennwortFehlt")
				End If

				Benutzer = New clsBenutzer(LoginInfo.BenutzerID, LoginInfo.Kennwort)
				If LoginInfo.AdminID <> "" AndAlso Not clsUtilites.compStrLCase(Benutzer.BenutzerID, LoginInfo.AdminID) Then
					Benutzer.AdminID = LoginInfo.AdminID
				End If

				Dim da As New OleDbDataAdapter
				Dim DS As DataSet
				Dim Sql As String
				Sql = "select * from Benutzer where BenutzerID=?"
				da.SelectCommand = New OleDbCommand(Sql, Conn)
				da.SelectCommand.Parameters.AddWithValue("BenutzerID", If(Benutzer.BenutzerID, ""))
				Dim cb As New OleDbCommandBuilder(da)
				da.UpdateCommand = cb.GetUpdateCommand

				'Jetzt lesen wir nur einen Datensatz. Das Objekt wird nicht automatisch wieder freigegeben.
				'  Das selbe ist mit unserem da (DataAdapter) der Fall.
				DS = New DataSet()
				Try
					If da.Fill(DS, "Benutzer") < 1 Then _
						Throw New clsMeltenorException("FMIhreEingabeIstUngueltig")

					'So, das was ich hier lesen wollte ist endlich da...
					Dim r As DataRow
					r = DS.Tables("Benutzer").Rows(0)
					'Jetzt prüfen wir, ob wir weitermachen können. Letzter Abbruch...
					If CType(r.Item("Status"), Integer) = 255 Then
						Throw New clsMeltenorException("FMIhrKontoIstGesperrt")
					End If
					'Wenn keiner eine Lizenz kauft und das Feld ID gültig bis gesetzt ist und abgelaufen
					If Not IsDBNull(r.Item("GueltigBis")) AndAlso LoginInfo.LizenzSoftware = "" AndAlso _
						CDate(r.Item("GueltigBis")) < Today Then Throw New clsMeltenorException("FMIhrKontoIstNichtMehrGueltig")

					'Feststellen, ob schon zu viele Loginversuche aufgelaufen sind (5)
					If CInt(r.Item("AnzahlLoginFehl")) >= 5 Then
						'Wenn, aktuelles Datum ist größer gleich LetzterLoginVersuch
						If CType(r("LetzterLoginVersuch"), Date) < Today Then
							'kann der Zähler wieder auf 0 gesetzt werden und weiter geht es
							r("AnzahlLoginFehl") = 0
						Else
							Throw New clsMeltenorException("FMAnzahlDerFalschenVersucheIstUeberschrittet")
						End If
					End If

					'Bei Jedem Loginversuch tragen wir Zugriffszeit in der Datenbank ein ... 
					r("LetzterLoginVersuch") = Now
					If Benutzer.Kennwort.Hash <> _
						clsConverter.nz(r.Item("Kennwort"), "").ToString Then
						r.Item("AnzahlLoginFehl") = CInt(r("AnzahlLoginFehl")) + 1
						Throw New clsMeltenorException("FMIhreEingabeIstUngueltig")
					End If

					r("AnzahlLoginFehl") = 0
					r("LetzterLogin") = r("LetzterLoginVersuch")

					transferRowToBenutzer( _
						DS.Tables("benutzer").Rows(0), Benutzer)

					If Benutzer.Admin Then
						Benutzer.setSprachen(LoginInfo.Sprachen)
						Benutzer.DBAdapter = LoginInfo.DbAdapterTyp
					End If

					If LoginInfo.LizenzSoftware <> "" Then
						Benutzer.LizenzSoftware = LoginInfo.LizenzSoftware
						Benutzer.GueltigBis = LoginInfo.IDGueltigBis
					Else
						'Im Fehlerfall ist unbekannt, has für eine Lizenz hat oder diese Buchung vorgenommen wurde.
						If Benutzer.Admin Then
							'Wenn er Admin ist, und nicht bucht (geht nur über AdminID), 
							'prüfen wir, ob das AdminKonto noch stimmt. wenn es das tut....
							If LoginInfo.AdminID = "" Then _
								Throw New clsExSoftwareLizenzNichtGueltig
							If Not clsUtilites.compStrLCase(Benutzer.BenutzerID, LoginInfo.AdminID) Then _
								Throw New clsExSoftwareLizenzNichtGueltig
						End If
					End If
					If Not Benutzer.softwareLizenzPruefen() Then
						'...die momentan genutzt wird immer noch stimmt.
						Throw New clsExSoftwareLizenzNichtGueltig
					End If
					'...und wenn alles gut geht, teste ich nur noch,
					'ob ein gebuchter Termin immer noch gilt....
					If (LoginInfo.IDGueltigBis.Year > 1) AndAlso _
							(LoginInfo.IDGueltigBis < Today) Then _
						Throw New clsExSoftwareLizenzNichtGueltig

					Benutzer.DB = Me

					r = Nothing
				Finally
					da.Update(DS, "Benutzer")
					'Die Aufräumarbeiten und freigaben.
					DS.Dispose()
					da.Dispose()
				End Try
			Catch ex As Exception
				Benutzer = Nothing
				Throw ex
			End Try
		Finally
			Me.Dispose()
			login = Benutzer
		End Try
	End Function
#End Region

#Region " Benutzerverwaltung auf Datenbankebene "
	Public Overrides Function getBenutzerListe() As DataTable
		Dim du As New OleDbDataAdapter
		Try
			Dim myDs As DataSet
			Dim Sql As String = "SELECT * FROM Benutzer"
			du.SelectCommand = New OleDbCommand(Sql, Conn)
			myDs = New DataSet()
			du.Fill(myDs, "Benutzer")
			Return myDs.Tables("Benutzer")
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Setzt die Spracheinstellung eines bestimmten Benutzers in der Datenbank
	''' </summary>
	''' <param name="sprache">Die Sprache</param>
	''' <returns>true, falls es geklappt hat.</returns>
	Public Overrides Function setBenutzerSprache(ByVal sprache As String) As Boolean
		Dim du As New OleDbDataAdapter
		Try
			Dim DS As DataSet
			Dim Sql As String
			Dim DR As DataRow

			Sql = "select bid,sprache from Benutzer where BID=" & _
					Benutzer.BID.ToString
			du.SelectCommand = New OleDbCommand(Sql, Conn)
			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(du)
			du.UpdateCommand = cb.GetUpdateCommand()

			DS = New DataSet
			du.Fill(DS, "Benutzer")
			If DS.Tables("benutzer").Rows.Count <> 1 Then _
				Throw New clsMeltenorException("FMFehler")

			DR = DS.Tables("benutzer").Rows(0)
			DR("Sprache") = sprache
			du.Update(DS, "Benutzer")
			Return True
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Liefert einen Benutzer
	''' </summary>
	''' <param name="BID">Die ID</param>
	''' <returns>Nothing, wenn der Benutzer nicht gefunden wurde.</returns>
	Public Overrides Function getBenutzer(ByVal BID As Integer) As clsBenutzer
		Dim du As New OleDbDataAdapter
		Try
			Dim BB As clsBenutzer
			Dim rBenutzer As DataRow
			Dim myDs As DataSet
			Dim Sql As String
			Sql = "SELECT * FROM Benutzer WHERE BID=" & BID.ToString
			du.SelectCommand = New OleDbCommand(Sql, Conn)
			myDs = New DataSet()

			du.Fill(myDs, "Benutzer")
			If myDs.Tables("Benutzer").Rows.Count < 1 Then Exit Function
			rBenutzer = myDs.Tables("Benutzer").Rows(0)

			BB = New clsBenutzer(rBenutzer.Item("BenutzerID"), "")
			transferRowToBenutzer(rBenutzer, BB)
			BB.State = clsBaseDbObject.ObjectState.osNotModified

			Return BB
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Fügt einen Benutzer hinzu
	''' </summary>
	''' <param name="BB">Benutzer, der hinzu gefügt wird.</param>
	''' <returns>True wenn alles gut ging.</returns>
	Public Overrides Function addBenutzer(ByRef BB As clsBenutzer) As Boolean

		If Not Benutzer.Admin Then Throw New clsMeltenorException("FMFehler")

		Dim da As New OleDbDataAdapter
		Try
			' die Id muss neu erzeugt werden.
			BB.BID = Me.getID("bid")
			startTransaction()

			Dim DS As DataSet
			Dim DR As DataRow
			Dim Sql As String

			Sql = "select * from Benutzer where BID=-1"
			da.SelectCommand = New OleDbCommand(Sql, Conn, Trans)
			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
			da.InsertCommand = cb.GetInsertCommand
			da.InsertCommand.Transaction = Trans
			DS = New DataSet()
			da.Fill(DS, "Benutzer")
			DR = DS.Tables("benutzer").NewRow
			DR.Item("bid") = BB.BID
			transferBenutzerToRow(DR, BB)
			DS.Tables("Benutzer").Rows.Add(DR)

			da.Update(DS, "Benutzer")
			BB.State = clsBaseDbObject.ObjectState.osNotModified
			addRecht_T(0, BB.BID, ObjektRecht.orLESEN)

			Me.setRechteBeispielprofile_T()

			commit()

			Return True
		Catch
			rollback()
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	'''  Erzeugt den AdminBenutzer in der Datenbank
	'''  Ist er bereits da, wird der Benutzer neu geschrieben.
	'''  (Eigentlich ausschließlich für die Umwandlung der Datenbanken
	'''  im Rahmen von update_db!!!!!!!!
	''' </summary>
	''' <param name="BB">Ein Objekt, das diesen Benutzer enthält.</param>
	''' <returns>Gibt 'wahr' zurück, wenn alles klappte, ansonsten 'falsch'</returns>
	Public Overrides Function createAdmin(ByRef BB As clsBenutzer) As Boolean
		Dim du As New OleDbDataAdapter
		Try
			Dim DS As DataSet
			Dim DR As DataRow
			Dim Sql As String

			Sql = "select * from Benutzer where BenutzerID=?"
			du.SelectCommand = New OleDbCommand(Sql, Conn)
			du.SelectCommand.Parameters.AddWithValue("BenutzerID", If(BB.BenutzerID, ""))
			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(du)
			du.InsertCommand = cb.GetInsertCommand
			DS = New DataSet()
			du.Fill(DS, "Benutzer")

			If DS.Tables("benutzer").Rows.Count < 1 Then
				DR = DS.Tables("benutzer").NewRow
				DR.Item("bid") = getID("bid")
				DS.Tables("Benutzer").Rows.Add(DR)
			Else
				DR = DS.Tables("benutzer").Rows(0)
			End If

			transferBenutzerToRow(DR, BB)

			du.Update(DS, "Benutzer")
			BB.State = clsBaseDbObject.ObjectState.osNotModified

			Return True
		Finally
			Conn.Close()
		End Try
	End Function

	''' <summary>
	''' Speichert einen Benutzer
	''' </summary>
	''' <param name="BB">Benutzer, der hinzu gefügt wird.</param>
	''' <returns>True wenn alles gut ging.</returns>
	Public Overrides Function speicherBenutzer(ByRef BB As clsBenutzer) As Boolean
		If Not Benutzer.Admin Then Throw New clsMeltenorException("FMFehler")
		Dim du As New OleDbDataAdapter
		Try
			startTransaction()
			Dim DS As DataSet
			Dim DR As DataRow
			Dim Sql As String

			Sql = "select * from Benutzer where BID=" & _
			  BB.BID.ToString
			du.SelectCommand = New OleDbCommand(Sql, Conn)
			du.SelectCommand.Transaction = Trans
			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(du)
			du.UpdateCommand = cb.GetUpdateCommand
			du.UpdateCommand.Transaction = Trans
			DS = New DataSet()
			du.Fill(DS, "Benutzer")

			If DS.Tables("benutzer").Rows.Count <> 1 Then Throw New clsMeltenorException("FMFehler")

			DR = DS.Tables("benutzer").Rows(0)
			transferBenutzerToRow(DR, BB)

			du.Update(DS, "Benutzer")
			If Me.getRecht_T(0, BB.BID) = ObjektRecht.orKEIN Then _
			  Me.addRecht_T(0, BB.BID, ObjektRecht.orLESEN)

			setRechteBeispielprofile_T()

			commit()

			Return True
		Catch ex As Exception
			rollback()
			Throw ex
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Löscht einen Benutzer und gibt Rechte wieder an Admin weiter
	''' </summary>
	''' <param name="BB">Benutzer, der gelöscht wird.</param>
	''' <returns>Anzahl der geänderten/gelöschten Datensätze.</returns>
	Public Overrides Function deleteBenutzer(ByRef BB As clsBenutzer) As Integer
		If Not Benutzer.Admin Then _
		  Throw New clsMeltenorException("FMFehler")

		Dim du As New OleDbDataAdapter
		Dim Sql As String
		Dim result As Integer
		Dim AdminBid As Integer
		Dim result2 As Integer
		Try
			startTransaction()

			AdminBid = Benutzer.BID

			' Das alles ist notwendig, weil man sich selbst freischalten muss.
			' Freischaltung und Zugriff geht nur, wenn schon Regeln gesetzt sind.
			' In der Datenbank ist aber kein Admin-Benutzer 'freigeschaltet' ...
			Sql = "DELETE FROM Rechte R1"
			' Was zunächst einmal nicht weitergegeben wird, sind die eigenen Ausleihen
			Sql = Sql & " WHERE(R1.Recht <> 4)"
			Sql = Sql & " AND R1.BID=" & Benutzer.BID
			Sql = Sql & " AND EXISTS (SELECT R2.RID"
			Sql = Sql & "         FROM Rechte R2 "
			Sql = Sql & " WHERE(R1.RID = R2.RID)"
			Sql = Sql & "          AND R2.BID=" & BB.BID
			Sql = Sql & " " & vbTab & vbTab & " AND Recht=4);"
			Me.doSql_T(Sql)

			' Alle Ausleihen, die nicht vom Besitzer stammen - und die dürfen weitergegeben werden
			Sql = "UPDATE Rechte SET BID=" & AdminBid.ToString
			Sql = Sql & " WHERE Recht=4 AND BID=" & BB.BID.ToString
			result2 = Me.doSql_T(Sql)
			' Die eigenen Ausleihen, das heißt alle datensätze, für die man der BESITZER ist, 
			' werden gelöscht...
			Sql = "DELETE FROM Rechte WHERE BID=" & BB.BID.ToString
			result = Me.doSql_T(Sql)

			Sql = "DELETE FROM Suche WHERE BID=" & BB.BID.ToString
			result = Me.doSql_T(Sql)

			Sql = "DELETE FROM Ordnerstruktur WHERE BID=" & BB.BID.ToString
			result = Me.doSql_T(Sql)

			Sql = "DELETE FROM SMWerte WHERE BID=" & BB.BID.ToString
			result = Me.doSql_T(Sql)

			Sql = "DELETE FROM Benutzer WHERE BID=" & BB.BID.ToString
			result = Me.doSql_T(Sql)

			Me.commit()

			Return result2
		Catch ex As Exception
			Me.rollback()
			Throw ex
		Finally
			Dispose()
		End Try
	End Function

#End Region

	''' <summary>
	''' Liefert von Zielobjekten in der Liste ein DataTable.
	''' </summary>
	''' <param name="liste">Die Liste, die erzeugt werden soll</param>
	''' <param name="sql">Ein Sql-Statement zur Abfrage der Datenbank mit den Profilen, 
	''' obwohl die Datenbankabfrage sich auch einzelne Profile angeboten werden. 
	''' Die Profile werden aus dieser Liste nicht entfernt.</param>
	Public Overrides Sub getTableFromListe(ByVal liste As clsLBaseDBObject, ByVal sql As String, ByVal TabellenName As String, ByVal DS As DataSet)
		Dim cmd As OleDbDataAdapter = New OleDbDataAdapter
		Dim x As Integer = 0
		Dim idListe As String = ""
		Dim Profil As clsBaseDbObject
		Try
			For Each Profil In liste.Values
				If Profil.Flag(DbObjectFlags.flSelect) Then
					x += 1
					If idListe <> "" Then idListe += ","
					idListe += Profil.ID.ToString
				End If
				If x = maxIN Then
					cmd.SelectCommand = New OleDbCommand(String.Format(sql, Me.Benutzer.BID, idListe), Me.Conn)
					cmd.Fill(DS, TabellenName)
					x = 0
					idListe = ""
				End If
			Next
			If x > 0 Then
				cmd.SelectCommand = New OleDbCommand(String.Format(sql, Me.Benutzer.BID, idListe), Me.Conn)
				cmd.Fill(DS, TabellenName)
			End If
		Finally
			Dispose()
		End Try
	End Sub

	Protected Overrides Sub importTabelle(ByVal ds As DataSet, ByVal typ As meltenorObjektTyp)
		Dim Tabelle As String = getTabelleFromTyp(typ)
		Dim FID As String = getIDFormTyp(typ)

		Dim dtSource As DataTable = ds.Tables(Tabelle)
		If Not Me.GibtEsTabelle(ds, Tabelle) Then Exit Sub

		Dim sql As String = "SELECT * FROM " + Tabelle + " WHERE " + FID + "=-1"

		Try
			startTransaction()

			Dim da As OleDbDataAdapter = New OleDbDataAdapter
			Dim dt As DataTable = New DataTable
			Dim c As OleDbCommand = New OleDbCommand(sql, Conn, Trans)

			da.SelectCommand = c
			da.SelectCommand.CommandType = CommandType.Text

			da.Fill(dt)

			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
			da.InsertCommand = cb.GetInsertCommand
			da.InsertCommand.Transaction = Trans

			dt = dtSource

			da.Update(dt)

			'Jetzt muss ich noch für alle Profile die Rechte für den Besitzer auf orBESITZER setzen
			For Each DR2 As DataRow In dtSource.Rows
				addRecht_T(DR2.Item("IDDB"), Benutzer.BID, ObjektRecht.orBESITZER)
			Next

			Trans.Commit()

		Catch ex As Exception

			Trans.Rollback()
			Throw ex

		Finally

			Dispose()

		End Try
	End Sub

	Protected Overrides Sub importTabelleXMWerte(ByVal ds As DataSet, ByVal typ As meltenorObjektTyp)
		Dim Tabelle As String = getXMWerteTabelleFromTyp(typ)
		Dim FID As String = getIDFormTyp(typ)

		Dim dtSource As DataTable = ds.Tables(Tabelle)
		If Not Me.GibtEsTabelle(ds, Tabelle) Then Exit Sub

		Dim sql As String = "SELECT * FROM " + Tabelle + " WHERE " + FID + "=-1"

		Try
			startTransaction()

			Dim da As OleDbDataAdapter = New OleDbDataAdapter
			Dim dt As DataTable = New DataTable
			Dim c As OleDbCommand = New OleDbCommand(sql, Conn, Trans)

			da.SelectCommand = c
			da.SelectCommand.CommandType = CommandType.Text

			da.Fill(dt)

			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
			da.InsertCommand = cb.GetInsertCommand
			da.InsertCommand.Transaction = Trans

			dt = dtSource

			da.Update(dt)

			Trans.Commit()

		Catch ex As Exception

			Trans.Rollback()
			Throw ex

		Finally

			Dispose()

		End Try
	End Sub

#Region " Abfragen einer kompletten Profilliste "

	''' <summary>
	''' Holt alle Firmen aus der Datenbank, auf die der Nutzer lesezugriff besitzt.
	''' </summary>
	''' <param name="Recht">Das Recht, für das die Liste gelsen werden soll.</param>
	''' <param name="FIIDs">Ein FIIDs (Array von Firmen-IDs), aud die die Suche beschränkt wird.</param>
	''' <param name="WhereClause">Eine weitere Einschränkung, deren Bezeichnungen in der Datenbank geschrieben sind.</param>
	Public Overrides Function getLFirmen(ByVal Recht As ObjektRecht, ByVal FIIDs As System.Array, ByVal WhereClause As String) As clsLFirmen
		Dim DT As New DataTable
		Try
			Dim da As OleDbDataAdapter
			Dim du As OleDbDataReader
			Dim S As String
			Dim DR As DataRow

			Select Case Recht
				Case ObjektRecht.orBESITZER
					S = "select * from FirmenVOwner as fi where fi.BID=" & _
						CStr(Benutzer.BID)
				Case Else
					S = "select * from FirmenVSel as fi where fi.BID=" & _
						CStr(Benutzer.BID)
			End Select

			Dim whereid As String

			If Not IsNothing(FIIDs) Then
				Select Case FIIDs.GetUpperBound(0)
					Case 0
						whereid = " and fi.FIID=" & FIIDs.GetValue(0).ToString
					Case Is > 0
						Dim Ausdruecke(FIIDs.GetUpperBound(0)) As String
						FIIDs.CopyTo(Ausdruecke, 0)
						whereid = " and fi.FIID in(" + Join(Ausdruecke, ",") + ")"
				End Select
			Else
				whereid = " and fi.FIID > 0 "
			End If

			If whereid <> "" Then S = S & whereid
			If WhereClause <> "" Then S = S & " and " & WhereClause

			Dim LK As New clsLFirmen

			da = New OleDbDataAdapter
			da.SelectCommand = New OleDbCommand(S, Conn)
			da.Fill(DT)

			If IsNothing(FIIDs) _
			  And WhereClause = "" _
			  And DT.Rows.Count > LieferungGrenze Then
				LK.Ueberfuellt = True
				Return LK
			End If

			For Each DR In DT.Rows
				' Read data into class
				Dim Firma As New clsFirma(Benutzer)
				Firma.State = clsBaseDbObject.ObjectState.osLoad
				With DR
					Firma.FIID = CInt(.Item("FIID"))
					Firma.FirmaAbteilung = _
							 CStr(clsConverter.nz(DR.Item("FirmaAbteilung"), ""))
					Firma.Strasse = _
							 CStr(clsConverter.nz(DR.Item("Strasse"), ""))
					Firma.NPlz = _
							 CStr(clsConverter.nz(DR.Item("NPlz"), ""))
					Firma.PLZ = _
							 CStr(clsConverter.nz(DR.Item("Plz"), ""))
					Firma.Ort = _
							 CStr(clsConverter.nz(DR.Item("Ort"), ""))
					Firma.Telefon = _
					  CStr(clsConverter.nz(DR.Item("Telefon"), ""))
					Firma.Branche = _
							 CStr(clsConverter.nz(DR.Item("Branche"), ""))
					Firma.BrancheDetail = _
							 CStr(clsConverter.nz(DR.Item("BrancheDetail"), ""))
					Firma.Betriebsgroesse = _
							 CStr(clsConverter.nz(DR.Item("Betriebsgroesse"), ""))
					Firma.Bemerkung = _
							 CStr(clsConverter.nz(DR.Item("Bemerkung"), ""))
					Firma.ErstelltVon = _
							 CStr(clsConverter.nz(DR.Item("ErstelltVon"), ""))
					Firma.ErstelltAm = _
							 CDate(clsConverter.nz(DR.Item("ErstelltAm")))
					Firma.Stand = _
							 CDate(clsConverter.nz(DR.Item("Stand")))
					Firma.Rechte = _
							 CType(.Item("Recht"), ObjektRecht)
				End With
				S = "select count(AID) from " & _
				  "AnforderungenVSel where BID=" & Benutzer.BID & _
					" and FIID=" & Firma.FIID
				Dim c As OleDbCommand = New OleDbCommand(S, Conn)
				du = c.ExecuteReader()
				du.Read()
				Firma.AnzAnforderungen = du.GetInt32(0)
				du.Close()

				With DR
					Firma.LizenzMELTENOR = CStr(clsConverter.nz(DR.Item("LizenzMELTENOR"), ""))
					Firma.GeaendertVon = CStr(clsConverter.nz(DR.Item("GeaendertVon"), ""))
					Firma.GeaendertAm = CDate(clsConverter.nz(DR.Item("GeaendertAm")))
				End With
				Firma.State = clsBaseDbObject.ObjectState.osNotModified
				LK.add(Firma.FIID, Firma)
			Next
			Return LK
		Finally
			Dispose()
		End Try
	End Function
	''' <summary>
	''' Liefert eine Liste von Anforderungen als Unterobjekt einer Firma.
	''' </summary>
	''' <param name="Recht">Das Recht, das ich auf die Anforderungen benötige</param>
	''' <param name="Firma">Das Objekt, dessen Anforderungen ich wissen möchte.</param>
	Public Overrides Function getLAnforderungen(ByVal Recht As ObjektRecht, ByVal Firma As clsFirma, ByVal AIDs As System.Array, ByVal WhereClause As String) As clsLAnforderungen
		Dim DT As New DataTable
		Try
			Dim S As String
			Dim A As clsAnforderung
			Dim da As OleDbDataAdapter
			Dim DR As DataRow

			Dim Liste As New clsLAnforderungen
			If WhereClause <> "" Then
				S = "SELECT a.AID FROM (AnforderungenVSel as a INNER JOIN MerkmaleAnfVsel AS m ON a.AID = m.AID) " & _
				  " INNER JOIN Firmen AS fi ON a.FIID = fi.FIID WHERE a.BID=" & _
				  CStr(Benutzer.BID)
				If Not clsBaseDbObject.darfSehen(Recht) Then _
					S = S & " and a.Recht=" & CType(Recht, Integer)
			Else
				Select Case Recht
					Case ObjektRecht.orBESITZER
						S = "select a.* from AnforderungenVOwner as a "

					Case Else
						S = "select a.* from AnforderungenVSel as a "
				End Select
				S = S & " where a.BID=" & CStr(Benutzer.BID)
			End If
			If Not IsNothing(Firma) Then
				S = S & " and a.FIID=" & Firma.FIID
			Else
				S = S & " and a.FIID <> 0"
			End If

			If Not IsNothing(AIDs) Then
				Dim whereid As String
				Select Case AIDs.GetUpperBound(0)
					Case 0
						whereid = " and a.AID=" & AIDs.GetValue(0).ToString
					Case Is > 0
						Dim Ausdruecke(AIDs.GetUpperBound(0)) As String
						AIDs.CopyTo(Ausdruecke, 0)
						whereid = " and a.AID in(" + Join(Ausdruecke, ",") + ")"
				End Select
				If whereid <> "" Then S = S & whereid
			End If
			If WhereClause <> "" Then
				S = S & " and " & WhereClause & " GROUP BY a.AID"
			Else
				S = S & " order by a.FIID"
			End If

			da = New OleDbDataAdapter
			da.SelectCommand = New OleDbCommand(S, Conn)
			da.Fill(DT)

			'Zum Abschluss der Auswahl prüfen wir, ob überhaupt was zu lesen ist
			If IsNothing(AIDs) And WhereClause = "" Then
				If DT.Rows.Count > LieferungGrenze Then
					Liste.Ueberfuellt = True
					Return Liste
				End If
			End If

			If WhereClause <> "" Then
				Dim i As Integer
				AIDs = Array.CreateInstance(GetType(String), DT.Rows.Count)
				i = 0
				For Each DR In DT.Rows
					AIDs.SetValue(CStr(DR.Item(0).ToString), i)
					i += 1
				Next
				If i > 0 Then
					Return (getLAnforderungen(Recht, Firma, AIDs, ""))
				Else
					Return Liste
				End If
			End If

			For Each DR In DT.Rows
				With DR
					If IsNothing(Firma) Then
						Firma = getFirma(ObjektRecht.orLESEN, CInt(.Item("FIID")))
					Else
						If Firma.FIID <> CInt(.Item("FIID")) Then
							Firma = getFirma(ObjektRecht.orLESEN, CInt(.Item("FIID")))
						End If
					End If
					If Not IsNothing(Firma) Then
						A = New clsAnforderung(Firma)
						A.State = clsBaseDbObject.ObjectState.osLoad
						A.ID = CInt(.Item("AID"))
						A.FirmaAbteilung =
							 clsConverter.nz(DR.Item("FirmaAbteilung"), "").ToString
						A.Branche =
							 clsConverter.nz(DR.Item("Branche"), "").ToString
						A.BrancheDetail =
							 clsConverter.nz(DR.Item("BrancheDetail"), "").ToString
						A.Betriebsgroesse =
							 clsConverter.nz(DR.Item("Betriebsgroesse"), "").ToString
						A.Ansprechpartner =
							 clsConverter.nz(DR.Item("Ansprechpartner"), "").ToString
						A.Telefon =
							 clsConverter.nz(DR.Item("Telefon"), "").ToString
						A.Taetigkeit =
							 clsConverter.nz(DR.Item("Taetigkeit"), "").ToString
						A.Beruf =
							 clsConverter.nz(DR.Item("Beruf"), "").ToString
						A.Fachrichtung =
							 clsConverter.nz(DR.Item("Fachrichtung"), "").ToString
						A.Arbeitsaufgabe =
							 clsConverter.nz(DR.Item("Arbeitsaufgabe"), "").ToString
						A.Arbeitsorte =
							 clsConverter.nz(DR.Item("Arbeitsorte"), "").ToString
						A.Arbeitsmarkt =
							 clsConverter.nz(DR.Item("Arbeitsmarkt"), "").ToString
						A.EinzelneAufgaben =
							 clsConverter.nz(DR.Item("EinzelneAufgaben"), "").ToString
						A.NotwendigeQualifikationen =
							 clsConverter.nz(DR.Item("NotwendigeQualifikationen"), "").ToString
						A.NotQualDetail =
							 clsConverter.nz(DR.Item("NotQualDetail"), "").ToString
						A.FormaleQualifikationen =
							 clsConverter.nz(DR.Item("FormaleQualifikationen"), "").ToString
						A.LohnGehalt =
							clsConverter.nz(DR.Item("LohnGehalt"), "").ToString
						A.Arbeitsmittel =
							 clsConverter.nz(DR.Item("Arbeitsmittel"), "").ToString
						A.Bemerkung =
							 clsConverter.nz(DR.Item("Bemerkung"), "").ToString
						A.BemerkungDatenerhebung =
							 clsConverter.nz(DR.Item("BemerkungDatenerhebung"), "").ToString
						A.Stand =
							CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("Stand"))))
						A.ErstelltAm =
							CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("ErstelltAm"))))
						A.ErstelltVon =
							 clsConverter.nz(DR.Item("ErstelltVon"), "").ToString
						A.Rechte =
							 CType(.Item("Recht"), ObjektRecht)

						A.LizenzMELTENOR =
								 clsConverter.nz(DR.Item("LizenzMELTENOR"), "").ToString
						A.GeaendertVon =
								 clsConverter.nz(DR.Item("GeaendertVon"), "").ToString
						A.GeaendertAm =
								CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("GeaendertAm"))))

						A.State = clsBaseDbObject.ObjectState.osNotModified

						Liste.add(A.ID, A)
					End If
				End With
			Next

			Return Liste
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Holt alle Klienten aus der Datenbank, auf die der Nutzer lesezugriff besitzt.
	''' </summary>
	''' <param name="recht">Das Recht, für das die Liste gelsen werden soll.</param>
	''' <param name="KIDs">Ein KIDs (Array von Klienten-IDs), aud die die Suche beschränkt wird.</param>
	''' <param name="WhereClause">Eine weitere Einschränkung, deren Bezeichnungen in der Datenbank geschrieben sind.</param>
	Public Overrides Function getLKlienten(ByVal recht As ObjektRecht, ByVal KIDs As System.Array, ByVal WhereClause As String) As clsLKlienten
		Dim DT As New DataTable
		Try
			Dim da As OleDbDataAdapter
			Dim du As OleDbDataReader
			Dim S As String
			Dim DR As DataRow

			Select Case recht
				Case ObjektRecht.orBESITZER
					S = "select * from KlientenVOwner as k where k.BID=" & CStr(Benutzer.BID)
				Case Else
					S = "select * from KlientenVSel as k where k.BID=" & CStr(Benutzer.BID)
			End Select

			Dim whereklid As String

			If Not IsNothing(KIDs) Then
				Select Case KIDs.GetUpperBound(0)
					Case 0
						whereklid = " and k.KID=" & KIDs.GetValue(0).ToString
					Case Is > 0
						Dim ausdruck(KIDs.GetUpperBound(0)) As String
						KIDs.CopyTo(ausdruck, 0)
						whereklid = " and k.KID in(" + Join(ausdruck, ",") + ")"
				End Select
				If whereklid <> "" Then S = S & whereklid
			End If
			If WhereClause <> "" Then S = S & " and " & WhereClause

			Dim LK As New clsLKlienten
			da = New OleDbDataAdapter
			da.SelectCommand = New OleDbCommand(S, Conn)
			da.Fill(DT)

			If IsNothing(KIDs) _
			  And WhereClause = "" _
			  And DT.Rows.Count > LieferungGrenze Then
				LK.Ueberfuellt = True
				Return LK
			End If

			For Each DR In DT.Rows
				Dim Klient As New clsKlient(Benutzer)
				Klient.State = clsBaseDbObject.ObjectState.osLoad
				With DR
					Klient.KID = CInt(.Item("KID"))
					Klient.Anrede =
							 clsConverter.nz(DR.Item("Anrede"), "").ToString
					Klient.Titel =
							 clsConverter.nz(DR.Item("Titel"), "").ToString
					Klient.Zuname =
							 clsConverter.nz(DR.Item("Zuname"), "").ToString
					Klient.Vorname =
						  clsConverter.nz(DR.Item("Vorname"), "").ToString
					Klient.Geburtsdatum =
					  CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("Geburtsdatum"))))
					Klient.GDB_Behinderung =
						  clsConverter.nz(DR.Item("GDB_Behinderung"), "").ToString
					Klient.Schwerbehindert =
					  CInt(clsConverter.nz(DR.Item("Schwerbehindert")))
					Klient.Strasse =
							clsConverter.nz(DR.Item("Strasse"), "").ToString
					Klient.NPlz =
							 clsConverter.nz(DR.Item("NPlz"), "").ToString
					Klient.PLZ =
							 clsConverter.nz(DR.Item("Plz"), "").ToString
					Klient.Ort =
							 clsConverter.nz(DR.Item("Ort"), "").ToString
					Klient.Telefon =
					  clsConverter.nz(DR.Item("Telefon"), "").ToString
					Klient.Familienstand =
					  clsConverter.nz(DR.Item("Familienstand"), "").ToString
					Klient.AnzahlKinder =
					  CInt(clsConverter.nz(DR.Item("AnzahlKinder")))
					Klient.Taetigkeit =
							 clsConverter.nz(DR.Item("Taetigkeit"), "").ToString
					Klient.Status =
					  CInt(clsConverter.nz(DR.Item("Status")))
					Klient.Arbeitsunfaehig =
					  CInt(clsConverter.nz(DR.Item("Arbeitsunfaehig")))
					Klient.Arzt =
							 clsConverter.nz(DR.Item("Arzt"), "").ToString
					Klient.ICD_Diagnose =
							 clsConverter.nz(DR.Item("ICD_Diagnose"), "").ToString
					Klient.Hauptdiagnose =
							 clsConverter.nz(DR.Item("Hauptdiagnose"), "").ToString
					Klient.Diagnose =
							 clsConverter.nz(DR.Item("Diagnose"), "").ToString
					Klient.RehaMassnahmen =
							 clsConverter.nz(DR.Item("RehaMassnahmen"), "").ToString
					Klient.Berufsanamnese =
							 clsConverter.nz(DR.Item("Berufsanamnese"), "").ToString
					Klient.Bemerkung =
							 clsConverter.nz(DR.Item("Bemerkung"), "").ToString
					Klient.ErstelltVon =
							 clsConverter.nz(DR.Item("ErstelltVon"), "").ToString
					Klient.ErstelltAm =
							 CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("ErstelltAm"))))
					Klient.Stand =
					 CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("Stand"))))
					Klient.Rechte =
							 CType(.Item("Recht"), ObjektRecht)
				End With
				S = "select count(FID) from FaehigkeitenVSel where BID=" & Benutzer.BID & " and KID=" & CStr(Klient.KID)
				Dim c As OleDbCommand = New OleDbCommand(S, Conn)
				du = c.ExecuteReader()
				du.Read()
				Klient.AnzFaehigkeiten = du.GetInt32(0)
				du.Close()

				With DR
					Klient.LizenzMELTENOR =
							 clsConverter.nz(DR.Item("LizenzMELTENOR"), "").ToString
					Klient.GeaendertVon =
							 clsConverter.nz(DR.Item("GeaendertVon"), "").ToString
					Klient.GeaendertAm =
							CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("GeaendertAm"))))
				End With

				Klient.State = clsBaseDbObject.ObjectState.osNotModified

				LK.add(Klient.KID, Klient)
			Next

			Return LK
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Liefert eine Liste von Fähigkeiten als Unterobjekt eines Klienten.
	''' </summary>
	''' <param name="recht">Das Recht, das ich auf die Anforderungen benötige</param>
	''' <param name="Klient">Die Liste, deren Anforderungen ich wissen möchte.</param>
	Public Overrides Function getLFaehigkeiten(ByVal recht As ObjektRecht, ByVal Klient As clsKlient, _
				ByVal FIDs As System.Array, ByVal WhereClause As String) As clsLFaehigkeiten
		Dim DT As New DataTable
		Dim LFae As New clsLFaehigkeiten
		Dim LFaeSort As New clsLFaehigkeiten

		Try
			Dim Liste As New clsLFaehigkeiten
			Dim S As String, F As clsFaehigkeit
			Dim da As OleDbDataAdapter
			Dim DR As DataRow

			If WhereClause <> "" Then
				S = "Select f.FID " & _
				  "FROM (FaehigkeitenVSel AS f INNER JOIN KlientenVSel AS k ON f.KID = k.KID) " & _
				  "INNER JOIN MerkmaleFaeVsel AS m ON f.FID = m.FID WHERE f.BID=" & _
				  CStr(Benutzer.BID)
				If Not clsBaseDbObject.darfSehen(recht) Then
					S = S & " and f.Recht=" & CType(recht, Integer)
				End If
			Else
				Select Case CType(recht, Integer)
					Case ObjektRecht.orBESITZER
						S = "select * from FaehigkeitenVOwner as f "
					Case Else
						S = "select * from FaehigkeitenVSel as f "
				End Select
				S = S & " where f.BID=" & CStr(Benutzer.BID)
			End If
			If Not IsNothing(Klient) Then
				S = S & " and f.KID=" & CStr(Klient.KID)
			End If

			If Not IsNothing(FIDs) Then
				Dim whereid As String
				Select Case FIDs.GetUpperBound(0)
					Case 0
						whereid = " and f.FID=" & FIDs.GetValue(0).ToString
					Case Is > 0
						Dim Ausdruecke(FIDs.GetUpperBound(0)) As String
						FIDs.CopyTo(Ausdruecke, 0)
						whereid = " and f.FID in(" + Join(Ausdruecke, ",") + ")"
				End Select
				If whereid <> "" Then S = S & whereid
			End If
			If WhereClause <> "" Then
				S = S & " and " & WhereClause & " GROUP BY f.FID"
			Else
				S = S & " order by f.KID"
			End If

			da = New OleDbDataAdapter
			da.SelectCommand = New OleDbCommand(S, Conn)
			da.Fill(DT)

			'Zum Abschluss der Auswahl prüfen wir, ob überhaupt was zu lesen ist
			If IsNothing(FIDs) And WhereClause = "" Then
				If DT.Rows.Count > LieferungGrenze Then
					Liste.Ueberfuellt = True
					Return Liste
				End If
			End If

			If WhereClause <> "" Then
				Dim i As Integer
				FIDs = Array.CreateInstance(GetType(String), DT.Rows.Count)
				i = 0
				For Each DR In DT.Rows
					FIDs.SetValue(CStr(DR.Item(0).ToString), i)
					i += 1
				Next
				If i > 0 Then
					Return (getLFaehigkeiten(recht, Nothing, FIDs, ""))
				Else
					Return Liste
				End If
			End If

			For Each DR In DT.Rows
				With DR
					If IsNothing(Klient) Then
						Klient = getKlient(ObjektRecht.orLESEN, CInt(.Item("KID")))
					Else
						If Klient.KID <> CInt(.Item("KID")) Then
							Klient = getKlient(ObjektRecht.orLESEN, CInt(.Item("KID")))
						End If
					End If
					If Not IsNothing(Klient) Then
						F = New clsFaehigkeit(Klient)
						F.State = clsBaseDbObject.ObjectState.osLoad
						F.ID = CInt(.Item("FID"))
						F.Auftraggeber = clsConverter.nz(DR.Item("Auftraggeber"), "").ToString
						F.Kostentraeger = clsConverter.nz(DR.Item("Kostentraeger"), "").ToString
						F.ICD_Diagnose = clsConverter.nz(DR.Item("ICD_Diagnose"), "").ToString
						F.Hauptdiagnose = clsConverter.nz(DR.Item("Hauptdiagnose"), "").ToString
						F.Diagnose = clsConverter.nz(DR.Item("Diagnose"), "").ToString
						F.Untersuchungsgrund = clsConverter.nz(DR.Item("Untersuchungsgrund"), "").ToString
						F.Bemerkung = clsConverter.nz(DR.Item("Bemerkung"), "").ToString
						F.BemerkungDatenerhebung = clsConverter.nz(DR.Item("BemerkungDatenerhebung"), "").ToString
						F.ErstelltVon = clsConverter.nz(DR.Item("ErstelltVon"), "").ToString
						F.ErstelltAm = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("ErstelltAm"))))
						F.Stand = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("Stand"))))
						F.Rechte = CType(.Item("Recht"), ObjektRecht)
						F.LizenzMELTENOR = clsConverter.nz(DR.Item("LizenzMELTENOR"), "").ToString
						F.GeaendertVon = clsConverter.nz(DR.Item("GeaendertVon"), "").ToString
						F.GeaendertAm = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("GeaendertAm"))))
						F.State = clsBaseDbObject.ObjectState.osNotModified
						Liste.add(F.ID, F)
					End If
				End With
			Next
			Return Liste
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Holt die Vergleiche des aktuellen Benutzers, auf die er zugreifen kann.
	''' </summary>
	''' <param name="recht">Die Rechte, die der Benutzer benötigt, um sie in der Liste zu sehen.</param>
	''' <param name="VIDs">Ein VIDsArray, oder NO Array wenn alle zugreifbaren Vergleiche gemeint sind.</param>
	''' <param name="WhereClause">Die weitere Einschränkung in der Datenbanksprache.</param>
	''' <param name="VergleichTyp">Der Vergleichstyp, der verwendet wird und den der Vergleich haben soll.</param>
	Public Overrides Function getLVergleiche(ByVal recht As ObjektRecht, ByVal VIDs As System.Array, ByVal WhereClause As String, ByVal VergleichTyp As clsVergleich.pvTyp) As clsLVergleiche
		Dim DT As New DataTable
		Try
			Dim Liste As New clsLVergleiche
			Dim S As String, R As String
			Dim V As clsVergleich
			Dim da As OleDbDataAdapter
			Dim DR As DataRow

			If WhereClause <> "" Then
				S = "SELECT v.VID FROM VergleicheVSel as v INNER JOIN MerkmaleVerVsel AS m ON v.VID = m.VID " & _
				  " WHERE v.BID=" & CStr(Benutzer.BID)
				If Not clsBaseDbObject.darfSehen(recht) Then
					S = S & " and v.Recht=" & CType(recht, Integer)
				End If
			Else
				Select Case recht
					Case Is <> ObjektRecht.orBESITZER
						S = "select * from VergleicheVSel as v where v.BID=" & CStr(Benutzer.BID)
					Case ObjektRecht.orBESITZER
						S = "select * from VergleicheVOwner as v where v.BID=" & CStr(Benutzer.BID)
				End Select
			End If
			If Not IsNothing(VIDs) Then
				Select Case VIDs.GetUpperBound(0)
					Case 0
						R = " and v.VID=" & VIDs.GetValue(0).ToString
					Case Is > 0
						Dim ausdruck(VIDs.GetUpperBound(0)) As String
						VIDs.CopyTo(ausdruck, 0)
						R = " and v.VID in(" + Join(ausdruck, ",") + ")"
				End Select
				If R <> "" Then S = S & R
			ElseIf VergleichTyp <> clsVergleich.pvTyp.pvtNone Then
				S = S & " and ProfilVergleichTyp=" & CType(VergleichTyp, Integer)
			End If
			If WhereClause <> "" Then
				S = S & " and " & WhereClause & " GROUP BY v.VID"
			End If

			da = New OleDbDataAdapter
			da.SelectCommand = New OleDbCommand(S, Conn)
			da.Fill(DT)

			'Zum Abschluss der Auswahl prüfen wir, ob überhaupt was zu lesen ist
			If IsNothing(VIDs) And WhereClause = "" Then
				If DT.Rows.Count > LieferungGrenze Then
					Liste.Ueberfuellt = True
					Return Liste
				End If
			End If

			If WhereClause <> "" Then
				Dim i As Integer
				VIDs = Array.CreateInstance(GetType(String), DT.Rows.Count)
				i = 0
				For Each DR In DT.Rows
					VIDs.SetValue(CStr(DR.Item(0).ToString), i)
					i += 1
				Next
				If i > 0 Then
					Return (getLVergleiche(recht, VIDs, "", clsVergleich.pvTyp.pvtNone))
				Else
					Return Liste
				End If
			End If

			For Each DR In DT.Rows
				V = New clsVergleich(Benutzer)
				V.State = clsBaseDbObject.ObjectState.osLoad
				With DR
					V.ID = CType(.Item("VID"), Integer)
					V.LProfil = CInt(clsConverter.nz(DR.Item("LProfil")))
					V.RProfil = CInt(clsConverter.nz(DR.Item("RProfil")))
					V.profilVergleichTyp = CType(clsConverter.nz(DR.Item("profilVergleichTyp")), clsVergleich.pvTyp)
					V.LAnzeigeW = clsConverter.nz(DR.Item("LAnzeige"), "").ToString
					V.RAnzeigeW = clsConverter.nz(DR.Item("RAnzeige"), "").ToString
					V.anzHM = CInt(clsConverter.nz(DR.Item("AnzHM")))
					V.anzHMUeber = CInt(clsConverter.nz(DR.Item("AnzHMUeber")))
					V.anzHMUnter = CInt(clsConverter.nz(DR.Item("AnzHMUnter")))
					V.anzDM = CInt(clsConverter.nz(DR.Item("AnzDM")))
					V.anzDMUeber = CInt(clsConverter.nz(DR.Item("AnzDMUeber")))
					V.anzDMUnter = CInt(clsConverter.nz(DR.Item("AnzDMUnter")))
					V.LLizenz = clsConverter.nz(DR.Item("LLizenz"), "").ToString
					V.RLizenz = clsConverter.nz(DR.Item("RLizenz"), "").ToString
					V.LStand = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("LStand"))))
					V.RStand = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("RStand"))))
					V.LProfilTyp = CType(clsConverter.nz(DR.Item("LProfilTyp")), clsProfil.ProfilTyp)
					V.RProfilTyp = CType(clsConverter.nz(DR.Item("RProfilTyp")), clsProfil.ProfilTyp)
					V.LBearbeiter = clsConverter.nz(DR.Item("LBearbeiter"), "").ToString
					V.RBearbeiter = clsConverter.nz(DR.Item("RBearbeiter"), "").ToString
					V.LGeaendertAm = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("LGeaendertAm"))))
					V.RGeaendertAm = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("RGeaendertAm"))))
					V.Stand = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("Stand"))))
					V.Bemerkung = clsConverter.nz(DR.Item("Bemerkung"), "").ToString
					V.ErstelltVon = clsConverter.nz(DR.Item("ErstelltVon"), "").ToString
					V.ErstelltAm = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("ErstelltAm"))))
					V.Rechte = CType(.Item("Recht"), ObjektRecht)

					Select Case V.LProfilTyp
						Case clsProfil.ProfilTyp.ptAnforderung
							If CInt(clsConverter.nz(DR.Item("LAID"), 0)) = 0 Then
								V.LLinkState = clsVergleich.linkState.lsUnavailable
							Else
								If CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("LAGeaendertAm")))) > V.LGeaendertAm Then
									V.LLinkState = clsVergleich.linkState.lsChanged
								End If
							End If
						Case Else
							If CInt(clsConverter.nz(DR.Item("LFID"), 0)) = 0 Then
								V.LLinkState = clsVergleich.linkState.lsUnavailable
							Else
								If CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("LFGeaendertAm")))) > V.LGeaendertAm Then
									V.LLinkState = clsVergleich.linkState.lsChanged
								End If
							End If
					End Select
					Select Case V.RProfilTyp
						Case clsProfil.ProfilTyp.ptAnforderung
							If CInt(clsConverter.nz(DR.Item("RAID"), 0)) = 0 Then
								V.RLinkState = clsVergleich.linkState.lsUnavailable
							Else
								If CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("RAGeaendertAm")))) > V.RGeaendertAm Then
									V.RLinkState = clsVergleich.linkState.lsChanged
								End If
							End If
						Case Else
							If CInt(clsConverter.nz(DR.Item("RFID"), 0)) = 0 Then
								V.RLinkState = clsVergleich.linkState.lsUnavailable
							Else
								If CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("RFGeaendertAm")))) > V.RGeaendertAm Then
									V.RLinkState = clsVergleich.linkState.lsChanged
								End If
							End If
					End Select
					'Wenn ein Link auf ein normales oder besitzer Objekt zeigt, will ich auch das Recht
					If V.LLinkState <> clsVergleich.linkState.lsUnavailable Then
						If Me.getMyRecht(V.LProfil) = ObjektRecht.orKEIN Then
							V.LLinkState = clsVergleich.linkState.lsUnavailable
						End If
					End If
					If V.RLinkState <> clsVergleich.linkState.lsUnavailable Then
						If Me.getMyRecht(V.RProfil) = ObjektRecht.orKEIN Then
							V.RLinkState = clsVergleich.linkState.lsUnavailable
						End If
					End If

					V.LizenzMELTENOR = clsConverter.nz(DR.Item("LizenzMELTENOR"), "").ToString
					V.GeaendertVon = clsConverter.nz(DR.Item("GeaendertVon"), "").ToString
					V.GeaendertAm = CDate(clsConverter.objektToDate(clsConverter.nz(DR.Item("GeaendertAm"))))

				End With

				V.State = clsBaseDbObject.ObjectState.osNotModified

				Liste.add(V.ID, V)
			Next
			Return Liste
		Finally
			Dispose()
		End Try
	End Function
#End Region

#Region " Merkmale "
	''' <summary>
	''' Holt die Merkmale des Profils aus der Datenbank
	''' </summary>
	''' <param name="Profil">Das zur Merkmalliste zu geh. Profil</param>
	Public Overrides Function getLMerkmale(ByVal Profil As clsProfil) As clsLMerkmale
		Dim DTWerte As DataTable
		Dim DTMerkmale As New DataTable
		Dim WerteDV As DataView, Sql As String


		Dim WerteAusDB As Boolean = True

		Dim myTyp As clsProfilBesitzer.ProfilBesitzerTyp

		If IsNothing(Profil.Besitzer) Then
			myTyp = clsProfilBesitzer.ProfilBesitzerTyp.pbtUnknown
		Else
			myTyp = Profil.Besitzer.Typ
		End If

		Try
			Select Case myTyp
				Case clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche
					Sql = "select * from SMWerte where BID=" & Benutzer.BID & " and Bereich=" & CType(Profil.Typ, Integer)
					WerteAusDB = Not IsNothing(Profil.MerkmalListe)
				Case Else
					Select Case Profil.Typ
						Case clsProfil.ProfilTyp.ptAnforderung
							Sql = "select * from MerkmaleAnfVSel where AID="
						Case clsProfil.ProfilTyp.ptFaehigkeit
							Sql = "select * from MerkmaleFaeVSel where FID="
						Case clsProfil.ProfilTyp.ptVergleich
							Sql = "select * from MerkmaleVerVSel where VID="
					End Select
					WerteAusDB = (Profil.ID > 0)
					Sql = Sql & Profil.ID
			End Select

			Dim da As New OleDbDataAdapter(Sql, Conn)

			If WerteAusDB Then
				'Merkmalsliste lesen ou=wenn eine existiert
				DTWerte = New DataTable
				da.Fill(DTWerte)
				DTWerte.DefaultView.Sort = "MID"
				WerteDV = DTWerte.DefaultView
			End If

			Sql = "select * from Merkmale"
			da.SelectCommand.CommandText = Sql
			da.Fill(DTMerkmale)

			'Ich sorge hier mal dafür, dass die Merkmale nach ihrem HauptmerkmalsID sortiert sind.
			DTMerkmale.DefaultView.Sort = "VaterMID"

			Return Me.getLMerkmale(Profil, _
			  Me.getLMerkmaleTemplate(Profil, Nothing, DTMerkmale.DefaultView), WerteDV)
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Holt aus einem Profil einen einzelnen Merkmalswert.
	''' </summary>
	''' <param name="Profil">Das zugehörige Profil</param>
	''' <param name="MID">Die eindeutige Merkmal - ID</param>
	''' <returns>Den passenden Wert</returns>
	Public Overrides Function getMerkmalWert(ByVal Profil As clsProfil, ByVal MID As Integer) As Object
		Try
			Dim Sql As String

			Select Case Profil.Typ
				Case clsProfil.ProfilTyp.ptAnforderung
					Sql = "select Wert from MerkmaleAnfVSel where AID="
				Case clsProfil.ProfilTyp.ptFaehigkeit
					Sql = "select Wert from MerkmaleFaeVSel where FID="
				Case clsProfil.ProfilTyp.ptVergleich
					Sql = "select Wert from MerkmaleVerVSel where VID="
			End Select
			Sql = Sql & CStr(Profil.ID) & " and MID=" & CStr(MID)

			Dim da As New OleDbDataAdapter(Sql, Conn)

			Dim DT As New DataTable

			da.Fill(DT)

			If DT.Rows.Count = 0 Then Return Nothing
			Return DT.Rows(0).Item(0)
		Finally
			Dispose()
		End Try
	End Function
	''' <summary>
	''' Fügt die Merkmalliste aus LMerkmale dem Profil Profil in
	''' der Datenbank hinzu nach einigen Änderungen - siehe save()
	''' </summary>
	''' <param name="Profil">Das Profil, das die Merkmale besitzt</param>
	Protected Overrides Function add_T(ByVal Profil As clsProfil, ByVal LMerkmale As clsLMerkmale) As Boolean
		Dim da As New OleDbDataAdapter
		Dim myDs As New DataSet

		Dim rid As Integer = Profil.ID
		Dim Tabelle As String '(Name der Datenbank in der die Werte zu finden sind)
		Dim FIDFeldname As String 'Name des Indexfeldes in der Tabelle.
		Select Case Profil.Typ
			Case clsProfil.ProfilTyp.ptAnforderung
				Tabelle = "AMWerte"
				FIDFeldname = "AID"
			Case clsProfil.ProfilTyp.ptFaehigkeit
				Tabelle = "FMWerte"
				FIDFeldname = "FID"
			Case clsProfil.ProfilTyp.ptVergleich
				Tabelle = "VMWerte"
				FIDFeldname = "VID"
		End Select
		Dim Sql As String
		Sql = "SELECT * "
		Sql = Sql & " FROM " & Tabelle
		Sql = Sql & " WHERE " & FIDFeldname & "=-1"
		da.SelectCommand = New OleDbCommand(Sql, Conn, Trans)
		Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
		da.InsertCommand = cb.GetInsertCommand
		da.InsertCommand.Transaction = Trans

		da.Fill(myDs, Tabelle)

		Dim DT As DataTable = LMerkmale.getDT()
		For Each DR As DataRow In DT.Rows
			Dim dribid As DataRow
			dribid = myDs.Tables(Tabelle).NewRow
			dribid.Item(FIDFeldname) = CType(rid, String) 'Primärschlüssel
			dribid.Item("MID") = DR.Item("MID") 'Primärschlüssel
			dribid.Item("BModus") = DR.Item("BModus")
			dribid.Item("Wert") = DR.Item("Wert")
			dribid.Item("Textwert") = DR.Item("TextWert")
			dribid.Item("Bemerkung") = DR.Item("Bemerkung")
			If Profil.Typ = clsProfil.ProfilTyp.ptVergleich Then
				dribid.Item("LWert") = DR.Item("LWert")
				dribid.Item("RWert") = DR.Item("RWert")
				dribid.Item("BemerkungPV") = DR.Item("BemerkungPV")
			End If
			myDs.Tables(Tabelle).Rows.Add(dribid)
		Next

		da.Update(myDs, Tabelle)
		Return True
	End Function
	''' <summary>
	''' Fügt ein Merkmal wertemäßig in die Datenbank ein
	''' </summary>
	''' <param name="profil">Das Profil, für das der Wert hinzugefügt werden soll.</param>
	''' <param name="LMerkmale">Die Liste mit den Zuordnungen</param>
	Public Overrides Function add(ByVal profil As clsProfil, _
		ByVal LMerkmale As clsLMerkmale) As Boolean
		Dim ORid As Integer = profil.ID
		Dim da As New OleDbDataAdapter
		Dim MyCom As New OleDb.OleDbCommand
		Dim MyDs As New DataSet
		Dim RidIdentFeldName As String
		Dim Tabelle As String

		Try
			warten()
			Dim rid As Integer = getID("rid")
			startTransaction()

			If Not Benutzer.Admin Then
				profil.ErstelltVon = Benutzer.MELTENORBenutzername
				profil.ErstelltAm = Now
				profil.GeaendertVon = profil.ErstelltVon
				profil.GeaendertAm = profil.ErstelltAm
			End If

			Select Case profil.Typ
				Case clsProfil.ProfilTyp.ptAnforderung
					If Not (clsBaseDbObject.darfSehen(Me.getRecht_T(profil.BesitzerId, Benutzer.BID))) Then
						Throw New clsMeltenorException("FMRechteverletzung")
					End If

					Tabelle = "Anforderungen"
					RidIdentFeldName = "AID"
				Case clsProfil.ProfilTyp.ptFaehigkeit
					If Not (clsBaseDbObject.darfSehen(Me.getRecht_T(profil.BesitzerId, Benutzer.BID))) Then
						Throw New clsMeltenorException("FMRechteverletzung")
					End If

					Tabelle = "Faehigkeiten"
					RidIdentFeldName = "FID"
				Case clsProfil.ProfilTyp.ptVergleich
					Tabelle = "Vergleiche"
					RidIdentFeldName = "VID"
			End Select

			Me.addRecht_T(rid, Benutzer.BID, ObjektRecht.orBESITZER)
			MyCom.CommandText = "SELECT * FROM " & Tabelle & " WHERE " & _
				RidIdentFeldName & "=-1"
			MyCom.Connection = Conn
			MyCom.Transaction = Trans
			da.SelectCommand = MyCom
			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
			da.InsertCommand = cb.GetInsertCommand
			da.InsertCommand.Transaction = Trans

			da.Fill(MyDs, Tabelle)
			Dim DR As DataRow
			DR = MyDs.Tables(Tabelle).NewRow
			DR.Item(RidIdentFeldName) = rid 'Primärschlüssel
			Select Case profil.Typ
				Case clsProfil.ProfilTyp.ptAnforderung
					DR.Item("fiid") = CType(profil, clsAnforderung).Firma.FIID
				Case clsProfil.ProfilTyp.ptFaehigkeit
					DR.Item("kid") = CType(profil, clsFaehigkeit).Klient.KID
				Case clsProfil.ProfilTyp.ptVergleich
			End Select
			Me.transferProfilToRow(DR, profil)
			MyDs.Tables(Tabelle).Rows.Add(DR)
			da.Update(MyDs, Tabelle)

			' rid merken, wegen big-brother
			ORid = profil.ID
			' für save: id setzen
			profil.ID = rid
			add_T(profil, LMerkmale)

			Trans.Commit()
			profil.State = clsBaseDbObject.ObjectState.osNotModified
			Return True
		Catch ex As Exception
			profil.ID = ORid
			Trans.Rollback()
			Throw New clsMeltenorException(ex.Message)
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Speichert einen Profilbesitzer (Klient oder Firma)
	''' </summary>
	''' <param name="ProfilBesitzer">Der Besitzer</param>
	Public Overrides Function add(ByVal ProfilBesitzer As clsProfilBesitzer) As Boolean
		Dim ORid As Integer = ProfilBesitzer.ID
		Dim da As New OleDbDataAdapter
		Dim MyCom As New OleDb.OleDbCommand
		Dim MyDs As New DataSet
		Dim RidIdentFeldName As String
		Dim Tabelle As String

		Select Case ProfilBesitzer.Typ
			Case clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma
				Tabelle = "firmen"
				RidIdentFeldName = "FIID"
			Case clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient
				Tabelle = "Klienten"
				RidIdentFeldName = "KID"
		End Select

		Try

			Dim rid As Integer
			If ProfilBesitzer.ID = 0 Then
				rid = 0
			Else
				rid = getID("rid")
			End If

			If Not Benutzer.Admin Then
				ProfilBesitzer.ErstelltVon = Benutzer.MELTENORBenutzername
				ProfilBesitzer.ErstelltAm = Now
				ProfilBesitzer.GeaendertVon = ProfilBesitzer.ErstelltVon
				ProfilBesitzer.GeaendertAm = ProfilBesitzer.ErstelltAm
			End If

			startTransaction()

			Me.addRecht_T(rid, Benutzer.BID, ObjektRecht.orBESITZER)
			MyCom.CommandText = "SELECT * FROM " & Tabelle & " WHERE " & _
			  RidIdentFeldName & "=-1"
			MyCom.Connection = Conn
			MyCom.Transaction = Trans
			da.SelectCommand = MyCom
			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
			da.InsertCommand = cb.GetInsertCommand
			da.InsertCommand.Transaction = Trans

			da.Fill(MyDs, Tabelle)
			Dim DR As DataRow
			DR = MyDs.Tables(Tabelle).NewRow
			DR.Item(RidIdentFeldName) = rid

			Me.transferProfilBesitzerToRow(DR, ProfilBesitzer)

			MyDs.Tables(Tabelle).Rows.Add(DR)
			da.Update(MyDs, Tabelle)
			Trans.Commit()

			ORid = ProfilBesitzer.ID
			ProfilBesitzer.ID = rid
			ProfilBesitzer.State = clsBaseDbObject.ObjectState.osNotModified
			Return True
		Catch ex As Exception
			ProfilBesitzer.ID = ORid
			Trans.Rollback()
			Throw New clsMeltenorException(ex.Message)
		Finally
			Dispose()
		End Try
	End Function
	''' <summary>
	''' Speichert einen Profilbesitzer (Klient oder Firma)
	''' </summary>
	''' <param name="ProfilBesitzer">Besitzer, der gespeichert werden soll.</param>
	Public Overrides Function save(ByVal ProfilBesitzer As clsProfilBesitzer) As Boolean
		Dim da As New OleDbDataAdapter
		Dim MyCom As New OleDb.OleDbCommand
		Dim MyDs As New DataSet
		Dim RidIdentFeldName As String
		Dim Tabelle As String

		Select Case ProfilBesitzer.Typ
			Case clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma
				Tabelle = "firmen"
				RidIdentFeldName = "FIID"
			Case clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient
				Tabelle = "Klienten"
				RidIdentFeldName = "KID"
		End Select

		Try
			startTransaction()

			ProfilBesitzer.LizenzMELTENOR = Benutzer.LizenzMELTENOR
			ProfilBesitzer.GeaendertVon = Benutzer.MELTENORBenutzername
			ProfilBesitzer.GeaendertAm = Now

			If Not (clsBaseDbObject.darfSchreiben(Me.getRecht_T(ProfilBesitzer.ID, Benutzer.BID))) Then
				Throw New clsMeltenorException("FMRechteverletzung")
			End If

			MyCom.CommandText = "SELECT * FROM " & Tabelle & " WHERE " &
			  RidIdentFeldName & "=" & ProfilBesitzer.ID.ToString
			MyCom.Connection = Conn
			MyCom.Transaction = Trans
			da.SelectCommand = MyCom
			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
			da.InsertCommand = cb.GetInsertCommand
			da.InsertCommand.Transaction = Trans

			da.Fill(MyDs, Tabelle)
			If MyDs.Tables(Tabelle).Rows.Count <> 1 Then
				Throw New clsMeltenorException("FMFehler")
			End If
			Dim DR As DataRow
			DR = MyDs.Tables(Tabelle).Rows(0)
			Me.transferProfilBesitzerToRow(DR, ProfilBesitzer)
			da.Update(MyDs, Tabelle)
			Trans.Commit()
			ProfilBesitzer.State = clsBaseDbObject.ObjectState.osNotModified
		Catch ex As Exception
			Trans.Rollback()
			Throw New clsMeltenorException(ex.Message)
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Speichert die aktuelle Merkmalsliste
	''' </summary>
	''' <param name="profil">Der Besitzer des aktuellen Profils</param>
	''' <param name="LMerkmale">Die aktuell bearbeitete Liste</param>
	Public Overrides Function save(ByVal profil As clsProfil, _
		ByVal LMerkmale As clsLMerkmale) As Boolean
		Dim da As New OleDbDataAdapter
		Dim MyDs As New DataSet
		Dim RidIdentFeldName As String
		Dim Tabelle As String
		Dim Sql As String


		Try
			startTransaction()


			profil.LizenzMELTENOR = Benutzer.LizenzMELTENOR
			profil.GeaendertVon = Benutzer.MELTENORBenutzername
			profil.GeaendertAm = Now

			Select Case profil.Typ
				Case clsProfil.ProfilTyp.ptAnforderung
					If Not (clsBaseDbObject.darfSehen(Me.getRecht_T(profil.BesitzerId, Benutzer.BID))) Then
						Throw New clsMeltenorException("FMRechteverletzung")
					End If
					Tabelle = "Anforderungen"
					RidIdentFeldName = "AID"
				Case clsProfil.ProfilTyp.ptFaehigkeit
					If Not (clsBaseDbObject.darfSehen(Me.getRecht_T(profil.BesitzerId, Benutzer.BID))) Then
						Throw New clsMeltenorException("FMRechteverletzung")
					End If
					Tabelle = "Faehigkeiten"
					RidIdentFeldName = "FID"
				Case clsProfil.ProfilTyp.ptVergleich
					Tabelle = "Vergleiche"
					RidIdentFeldName = "VID"
			End Select
			If Not (clsBaseDbObject.darfSchreiben(Me.getRecht_T(profil.ID, Benutzer.BID))) Then
				Throw New clsMeltenorException("FMRechteverletzung")
			End If
			Sql = "SELECT * FROM " & Tabelle & " WHERE " & _
			  RidIdentFeldName & "=" & profil.ID.ToString
			da.SelectCommand = New OleDbCommand(Sql, Conn, Trans)
			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
			da.InsertCommand = cb.GetInsertCommand
			da.InsertCommand.Transaction = Trans

			da.Fill(MyDs, Tabelle)
			If MyDs.Tables(Tabelle).Rows.Count <> 1 Then
				Throw New clsMeltenorException("FMFehler")
			End If
			Dim DR As DataRow
			DR = MyDs.Tables(Tabelle).Rows(0)
			Me.transferProfilToRow(DR, profil)
			da.Update(MyDs, Tabelle)
			Me.save_T(profil, LMerkmale)
			Trans.Commit()
			profil.State = clsBaseDbObject.ObjectState.osNotModified
			LMerkmale.setState(clsBaseDbObject.ObjectState.osNotModified)
		Catch ex As Exception
			Trans.Rollback()
			Throw New clsMeltenorException(ex.Message)
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Speichert alle Merkmale ohne Transaction-Management für Vergleiche.
	''' </summary>
	''' <param name="Profil">Das zugehörige Profil.</param>
	''' <param name="LMerkmale">Die Profillsite</param>
	Protected Overloads Function save_T(ByVal Profil As clsProfil, ByVal LMerkmale As clsLMerkmale) As Boolean
		Dim da As New OleDbDataAdapter
		Dim myDs As New DataSet

		Dim rid As Integer = Profil.ID
		Dim Tabelle As String '(Name der Datenbank in der die Werte zu finden sind)
		Dim FIDFeldname As String 'Name des Indexfeldes in der Tabelle.
		Dim Sql As String

		Dim myTyp As clsProfilBesitzer.ProfilBesitzerTyp

		If IsNothing(Profil.Besitzer) Then
			myTyp = clsProfilBesitzer.ProfilBesitzerTyp.pbtUnknown
		Else
			myTyp = Profil.Besitzer.Typ
		End If

		If myTyp = clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
			Sql = "select * from SMWerte where BID=" & Benutzer.BID & " and Bereich=" & CType(Profil.Typ, Integer)
			Tabelle = "SMWerte"
		Else
			Select Case Profil.Typ
				Case clsProfil.ProfilTyp.ptAnforderung
					Tabelle = "AMWerte"
					FIDFeldname = "AID"

				Case clsProfil.ProfilTyp.ptFaehigkeit
					Tabelle = "FMWerte"
					FIDFeldname = "FID"

				Case clsProfil.ProfilTyp.ptVergleich
					Tabelle = "VMWerte"
					FIDFeldname = "VID"
			End Select
			Sql = "SELECT *"
			Sql = Sql & " FROM " & Tabelle
			Sql = Sql & " WHERE " & FIDFeldname & "=" & rid.ToString
		End If
		da.SelectCommand = New OleDbCommand(Sql, Conn, Trans)
		da.MissingSchemaAction = MissingSchemaAction.AddWithKey
		Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
		da.UpdateCommand = cb.GetUpdateCommand
		da.UpdateCommand.Transaction = Trans

		da.Fill(myDs, Tabelle)

		Dim DT As DataTable = LMerkmale.getDT()

		Dim Key() As Object

		If myTyp = clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
			ReDim Key(2)
			Key(0) = Benutzer.ID
			Key(1) = CType(Profil.Typ, Integer)
		Else
			ReDim Key(1)
			Key(0) = rid
		End If

		For Each DR As DataRow In DT.Rows
			If myTyp = clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
				Key(2) = DR.Item("Mid")
			Else
				Key(1) = DR.Item("Mid")
			End If
			Dim dribid As DataRow
			dribid = myDs.Tables(Tabelle).Rows.Find(Key)
			If IsNothing(dribid) Then
				dribid = myDs.Tables(Tabelle).NewRow
				If myTyp = clsProfilBesitzer.ProfilBesitzerTyp.pbtSuche Then
					dribid.Item("Bid") = Key(0) 'Primärschlüssel
					dribid.Item("Bereich") = Key(1) 'Primärschlüssel
					dribid.Item("MID") = Key(2) 'Primärschlüssel
				Else
					dribid.Item(FIDFeldname) = Key(0) 'Primärschlüssel
					dribid.Item("MID") = Key(1) 'Primärschlüssel
				End If

				myDs.Tables(Tabelle).Rows.Add(dribid)
			End If
			dribid.Item("BModus") = DR.Item("BModus")
			dribid.Item("Wert") = DR.Item("Wert")
			dribid.Item("Textwert") = DR.Item("TextWert")
			dribid.Item("Bemerkung") = DR.Item("Bemerkung")
			If Profil.Typ = clsProfil.ProfilTyp.ptVergleich Then
				dribid.Item("BemerkungPV") = DR.Item("BemerkungPV")
			End If

		Next

		da.Update(myDs, Tabelle)
	End Function
#End Region

#Region " Löscher "

	''' <summary>
	''' Löscht einen Besitzer
	''' </summary>
	''' <param name="Profilbesitzer">Löscht den gesamten Besitzer</param>
	Public Overrides Function delete(ByVal Profilbesitzer As clsProfilBesitzer) As Boolean
		Dim da As New OleDbDataAdapter
		Dim Tabelle As String
		Dim ObjektTabelle As String
		Dim ProfilTyp As clsProfil.ProfilTyp
		Dim ee As Integer
		Dim FIDFeldname As String 'Name des Indexfeldes in der Tabelle.
		Dim RidIdentFeldName As String
		Dim Sql As String
		Dim ProfilId As Integer

		Select Case Profilbesitzer.Typ
			Case clsProfilBesitzer.ProfilBesitzerTyp.pbtFirma
				ProfilTyp = clsProfil.ProfilTyp.ptAnforderung
				ObjektTabelle = "firmen"
				Tabelle = "Anforderungen"
				FIDFeldname = "FIID"
				RidIdentFeldName = "AID"
			Case clsProfilBesitzer.ProfilBesitzerTyp.pbtKlient
				ProfilTyp = clsProfil.ProfilTyp.ptFaehigkeit
				ObjektTabelle = "Klienten"
				Tabelle = "Faehigkeiten"
				FIDFeldname = "KID"
				RidIdentFeldName = "FID"
		End Select

		Try

			startTransaction()
			If Not (clsBaseDbObject.darfLoeschen(Me.getRecht_T(Profilbesitzer.ID, Benutzer.BID))) Then
				Throw New clsMeltenorException("FMRechteverletzung")
			End If

			Sql = "SELECT " & RidIdentFeldName & _
			  " FROM " & Tabelle & _
			  " WHERE " & FIDFeldname & "=" & Profilbesitzer.ID.ToString
			Dim c As OleDbCommand = New OleDbCommand(Sql, Conn)
			c.Transaction = Trans
			da.SelectCommand = c
			Dim DTLD As New DataTable
			da.Fill(DTLD)
			Dim DR As DataRow

			For Each DR In DTLD.Rows
				ProfilId = CInt(DR.Item(RidIdentFeldName))
				deleteProfilXMWerte_T(CInt(DR.Item(RidIdentFeldName)), ProfilTyp)
			Next

			Sql = "DELETE FROM " & ObjektTabelle & " WHERE " & _
			  FIDFeldname & "=" & Profilbesitzer.ID.ToString
			ee = Me.doSql_T(Sql)

			'Indizes entfernen
			Sql = "DELETE FROM OrdnerStruktur WHERE ObjektID=" & _
			  Profilbesitzer.ID.ToString
			ee = Me.doSql_T(Sql)

			'Profilrechte entfernen
			Sql = "DELETE FROM Rechte WHERE rid=" & Profilbesitzer.ID.ToString
			ee = Me.doSql_T(Sql)
			Trans.Commit()
			Return True
		Catch ex As Exception
			Trans.Rollback()
			Throw New clsMeltenorException(ex.Message)
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Löscht ein einzelnes Profil
	''' </summary>
	''' <param name="Profil">Das zu löschende Profil.</param>
	Public Overrides Function delete(ByVal Profil As clsProfil) As Boolean
		Try
			warten()
			startTransaction()
			deleteProfilXMWerte_T(Profil.ID, Profil.Typ)
			Trans.Commit()
			Profil = Nothing
			Return True
		Catch ex As Exception
			Trans.Rollback()
			Throw New clsMeltenorException(ex.Message)
		Finally
			Dispose()
		End Try
	End Function

	''' <summary>
	''' Löscht ein einzelnes Profil
	''' </summary>
	''' <param name="profiltyp">Profiltyp, das zu löschende Profil.</param>
	''' <param name="id">Die ID des Profils, das zu löschende Profil.</param>
	Protected Function deleteProfilXMWerte_T(ByVal id As Integer, ByVal profiltyp As clsProfil.ProfilTyp) As Boolean
		Dim ee As Integer
		Dim da As New OleDbDataAdapter

		If Not (clsBaseDbObject.darfLoeschen(Me.getRecht_T(id, Benutzer.BID))) Then
			Throw New clsMeltenorException("FMRechteverletzung")
		End If

		Dim Tabelle As String
		Dim ObjektTabelle As String
		Dim FIDFeldname As String 'Name des Indexfeldes in der Tabelle.
		Select Case profiltyp
			Case clsProfil.ProfilTyp.ptAnforderung
				Tabelle = "AMWerte"
				ObjektTabelle = "Anforderungen"
				FIDFeldname = "AID"
			Case clsProfil.ProfilTyp.ptFaehigkeit
				Tabelle = "FMWerte"
				ObjektTabelle = "Faehigkeiten"
				FIDFeldname = "FID"
			Case clsProfil.ProfilTyp.ptVergleich
				Tabelle = "VMWerte"
				ObjektTabelle = "Vergleiche"
				FIDFeldname = "VID"
		End Select

		Dim Sql As String = _
		  "DELETE FROM " & Tabelle & _
		  " WHERE " & FIDFeldname & "=" & id.ToString
		ee = Me.doSql_T(Sql)

		Sql = _
			  "DELETE FROM " & ObjektTabelle & _
			  " WHERE " & FIDFeldname & "=" & id.ToString
		ee = Me.doSql_T(Sql)

		'Indizes entfernen
		Sql = "DELETE FROM OrdnerStruktur WHERE ObjektID=" & _
		  id.ToString
		ee = Me.doSql_T(Sql)

		'Profilrechte entfernen
		Sql = "DELETE FROM Rechte WHERE rid=" & id.ToString
		ee = Me.doSql_T(Sql)
	End Function
#End Region

#Region " SuchKriterien abholen / speichern "
	''' <summary>
	''' Liest die Suchkriterien eines Suchobjektes anhand des Typs (Feld Bereich)
	''' </summary>
	''' <param name="S">Das anzupassende OBjekt</param>
	Public Overrides Sub getSuchKriterien(ByVal S As clsSuche)
		Dim dr As DataRow
		Dim da As New OleDbDataAdapter
		Dim MyCom As New OleDbCommand
		Dim MyDs As New DataSet
		Dim Tabelle As String = "Suche"

		Try
			MyCom.CommandText = "SELECT Suchkriterien FROM " & Tabelle & " WHERE BID=" & CStr(Benutzer.BID) & " AND Bereich=" & CStr(S.Typ)
			MyCom.Connection = Conn
			da.SelectCommand = MyCom

			da.Fill(MyDs, Tabelle)
			If MyDs.Tables(Tabelle).Rows.Count <> 1 Then
				Exit Sub
			Else
				dr = MyDs.Tables(Tabelle).Rows(0)
				S.fromString(dr.Item(0).ToString)
			End If

		Catch ex As Exception
			Throw New clsMeltenorException(ex.Message)
		Finally
			Dispose()
		End Try
	End Sub

	''' <summary>
	''' Speichert die Suchkriterien eines Suchobjektes anhand des Typs (Feld Bereich)
	''' </summary>
	''' <param name="S">Das abzuspeichernde Objekt</param>
	''' <remarks>Der Unterscheidungsschlüssel ist die Benutzer-ID und das Feld Bereich</remarks>
	Public Overrides Function save(ByVal S As clsSuche) As Boolean
		Dim dr As DataRow
		Dim da As New OleDbDataAdapter
		Dim MyCom As New OleDbCommand
		Dim MyDs As New DataSet
		Dim Tabelle As String = "Suche"

		Try
			startTransaction()
			MyCom.CommandText = "SELECT * FROM " & Tabelle & " WHERE BID=" & CStr(Benutzer.BID) & " AND Bereich=" & CStr(S.Typ)
			MyCom.Connection = Conn
			MyCom.Transaction = Trans
			da.SelectCommand = MyCom

			Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
			da.InsertCommand = cb.GetInsertCommand
			da.InsertCommand.Transaction = Trans
			da.UpdateCommand = cb.GetUpdateCommand
			da.UpdateCommand.Transaction = Trans
			da.Fill(MyDs, Tabelle)
			If MyDs.Tables(Tabelle).Rows.Count <> 1 Then
				dr = MyDs.Tables(Tabelle).NewRow
				dr.Item("BID") = Benutzer.BID
				dr.Item("Bereich") = S.Typ
				MyDs.Tables(Tabelle).Rows.Add(dr)
			Else
				dr = MyDs.Tables(Tabelle).Rows(0)
			End If

			dr.Item("Suchkriterien") = clsConverter.dataToDB(S.ToString)

			da.Update(MyDs, Tabelle)

			Select Case S.Typ
				Case SuchTyp.stAnforderung, SuchTyp.stFaehigkeit, SuchTyp.stVergleich
					save_T(S.SuchProfil, S.SuchProfil.MerkmalListe)
			End Select

			Trans.Commit()

		Catch ex As Exception
			Trans.Rollback()
			Throw New clsMeltenorException(ex.Message)
		Finally
			Dispose()
		End Try
	End Function
#End Region

	Public Overrides Property Parameter(ByVal Name As String, ByVal aDefault As String) As String
		Get
			Dim da As New OleDbDataAdapter
			Dim MyCom As New OleDbCommand
			Dim MyDs As New DataSet
			Dim Tabelle As String = "Param"

			Try
				MyCom.CommandText = "SELECT PWert FROM " & Tabelle & _
				  " WHERE PName=?"
				MyCom.Parameters.AddWithValue("PName", If(Name, ""))
				MyCom.Connection = Conn
				da.SelectCommand = MyCom

				da.Fill(MyDs, Tabelle)
				If MyDs.Tables(Tabelle).Rows.Count <> 1 Then
					Return aDefault
				Else
					Return MyDs.Tables(Tabelle).Rows(0)(0).ToString
				End If

			Catch ex As Exception
				Throw New clsMeltenorException(ex.Message)
			Finally
				Dispose()
			End Try
		End Get
		Set(ByVal Value As String)
			Dim dr As DataRow
			Dim da As New OleDbDataAdapter
			Dim MyCom As New OleDbCommand
			Dim MyDs As New DataSet
			Dim Tabelle As String = "Param"

			Try
				startTransaction()
				MyCom.CommandText = "SELECT PName, PWert FROM " & Tabelle & _
				  " WHERE PName=?"
				MyCom.Parameters.AddWithValue("PName", If(Name, ""))
				MyCom.Connection = Conn
				MyCom.Transaction = Trans
				da.SelectCommand = MyCom

				Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
				da.InsertCommand = cb.GetInsertCommand
				da.InsertCommand.Transaction = Trans
				da.UpdateCommand = cb.GetUpdateCommand
				da.UpdateCommand.Transaction = Trans
				da.Fill(MyDs, Tabelle)
				If MyDs.Tables(Tabelle).Rows.Count <> 1 Then
					dr = MyDs.Tables(Tabelle).NewRow
					dr.Item("PName") = Name
					MyDs.Tables(Tabelle).Rows.Add(dr)
				Else
					dr = MyDs.Tables(Tabelle).Rows(0)
				End If

				If Value = "" Then
					dr.Item("PWert") = aDefault
				Else
					dr.Item("PWert") = Value
				End If

				da.Update(MyDs, Tabelle)
				Trans.Commit()
			Catch ex As Exception
				Trans.Rollback()
				Throw New clsMeltenorException(ex.Message)
			Finally
				Dispose()
			End Try

		End Set
	End Property

	''' <param name="D">Das Datum</param>
	''' <returns>das Datum als Zeichenkonstante in DB-Ausdruck</returns>
	Public Overrides Function dateToWhereString(ByVal D As Date) As String
		Return "#" & Month(D) & "/" & Day(D) & "/" & Year(D) & "#"
	End Function

	''' <summary>
	''' Erzeugt eine getypte Kopie des aktuelle Objekts im Stand seiner Initialisierung 
	''' in der Datenbank
	''' </summary>
	''' <returns>Die getypte Kopie des Datenbankadapters</returns>
	''' <remarks>
	''' Bei einer Objektkopie darf aer aktuelle Benutzer nicht mitkopiert werden. 
	''' Dieser muss begrifflich neu erzeugt werden.
	''' Auch die Lizenzierung muss neu erfolgen. 
	''' Wie das erfolgt, muss der Datenbankadapter selbst entscheiden.
	''' </remarks>
	Public Overrides Function clone() As clsDbAdapter
		Dim myType As New clsDBAdapterAccess2002("", "")
		myType._Verbindung.ConnectionString = Me._Verbindung.ConnectionString
		myType.Benutzer = Me.Benutzer

		Return myType
	End Function

	''' <summary>
	''' Erzeugt ein neues clsDBAdapterAccess2002
	''' </summary>
	''' <param name="aAccessPWD">Das Kennwort für die Datenbank</param>
	''' <param name="aAccessPfad">Der Pfad und Name der Datenbank</param>
	Public Sub New(ByVal aAccessPWD As String, ByVal aAccessPfad As String)
		MyBase.New()
		Me.AccessPfad = aAccessPfad
		Me.AccessPWD = aAccessPWD

		Me.createDBWarteItem()

		Me._Verbindung.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
		  "Data Source=" & aAccessPfad & ";" & _
		  "User ID=Admin;" & _
							"Mode=Share Deny None;" & _
			"Jet OLEDB:Database Password=""" & AccessPWD & """;" & _
			"Jet OLEDB:Database Locking Mode=1;"
	End Sub
	Public Sub New(ByVal aAccessPfad As String)
		MyBase.New()
		Me.AccessPfad = aAccessPfad
		Me._Verbindung.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
			"Data Source=" & aAccessPfad & ";" & _
			"User ID=Admin;"
		createDBWarteItem()
	End Sub

	''' <summary>
	''' Verschlüsselt eine Access-Datenbank und schreibt Sie in den angegebenen Pfad.
	''' </summary>
	''' <param name="alterPfad">Quellpfad der zu verschlüsselnden Datenbank</param>
	''' <param name="neuePfad">Zielpfad für die neue verschlüsselte Datenbank</param>
	''' <param name="Kennwort">Das 'Datenbank'-Kennwort</param>
	Public Function verschluesseln(ByVal alterPfad As String, ByVal neuePfad As String, ByVal Kennwort As String) As String
		Dim passwort As String = ""
		Dim x As Integer
		Dim zufall(7) As Byte
		Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
			rng.GetBytes(zufall)
		End Using

		For x = 1 To 8
			passwort = passwort & Chr(64 + (zufall(x - 1) Mod 26))
		Next

		Dim engine As New JRO.JetEngineClass

		If Dir(neuePfad) <> "" Then
			Kill(neuePfad)
		End If
		engine.CompactDatabase("Data Source=" & alterPfad & ";Jet OLEDB:Database Password=" & Kennwort, _
				"Data Source=" & neuePfad & ";Jet OLEDB:Database Password=" & passwort)

		Kill(alterPfad)
		Rename(neuePfad, alterPfad)

		Return passwort
	End Function
End Class
End Namespace
