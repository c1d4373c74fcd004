' Maintains a Jet OLE DB text database. scanSeite stores the German texts of marked page controls
' in texte and where they occur in vorkommen, and MoveMeldungenToRDB imports message rows into
' texte. SpracheAnlegen adds a language by copying every German text under the new code, and
' createResource writes one language's rows to a .resources file. All methods share the conn
' field; each public one sets its connection string from dbpfad and disposes conn in its Finally
' block. Page keys are stored lowercased with a trailing "_suffix" removed, the form
' clsResourceManager.getString looks up.
Imports System.Web.UI
Imports System.Data.OleDb
Imports System.Resources
Imports nornetia.Hilfsklassen

Public Class clsResourcesDB
    ''' <summary>
    ''' Disposed at the end of each public call, so one instance serves one call at a time.
    ''' </summary>
    Dim conn As New OleDb.OleDbConnection

    ''' <summary>
    ''' Loads both tables completely and lets command builders derive INSERT and UPDATE statements.
    ''' It then walks the control tree and writes changes back, vorkommen before texte. Fill opens
    ''' and closes the connection itself. GetUpdateCommand throws unless each table has a primary
    ''' key or unique column. The path passed down is always empty here.
    ''' </summary>
    Public Sub scanSeite(ByVal p As Page, ByVal Seitenname As String, ByVal dbpfad As String)
        Dim adp As New OleDb.OleDbDataAdapter
        Dim adpVorkommen As New OleDb.OleDbDataAdapter
        Dim cmd As New OleDb.OleDbCommand
        Dim cmdVorkommen As New OleDb.OleDbCommand
        Dim ds As New DataSet("resources")


        Try

            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbpfad & _
                ";Jet OLEDB:Database Password=;"

            cmd.Connection = conn
            cmd.CommandText = "SELECT * FROM texte"
            adp.SelectCommand = cmd
            adp.Fill(ds, "texte")
            Dim cbuilder As New OleDbCommandBuilder(adp)
            adp.InsertCommand = cbuilder.GetInsertCommand
            adp.UpdateCommand = cbuilder.GetUpdateCommand
            cmdVorkommen.Connection = conn
            cmdVorkommen.CommandText = "SELECT * FROM vorkommen"
            adpVorkommen.SelectCommand = cmdVorkommen
            adpVorkommen.Fill(ds, "vorkommen")
            Dim cbuilerVorkommen As New OleDbCommandBuilder(adpVorkommen)
            adpVorkommen.InsertCommand = cbuilerVorkommen.GetInsertCommand
            adpVorkommen.UpdateCommand = cbuilerVorkommen.GetUpdateCommand

            Dim pfad As String
            pfad = ""
            getTextTranslate(p, pfad, Seitenname, ds)
            adpVorkommen.Update(ds.Tables("vorkommen"))
            adp.Update(ds.Tables("texte"))

        Finally
            ' Runs even when loading or saving fails, dropping cached rows and releasing the
            ' connection.
            ds.Clear()
            conn.Close()
            conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Descends into every control but registers only those whose ID starts with "Lan__" or "btn".
    ''' Their text comes from Label, Button, HtmlAnchor or HtmlGenericControl. A matching control of
    ''' another type is registered with the "###" placeholder, and empty texts are skipped. Controls
    ''' without an ID give an empty prefix from Left and are only descended into.
    ''' </summary>
    Private Sub getTextTranslate(ByVal contr As Control, ByVal pfad As String, ByVal seitenname As String, ByVal ds As DataSet)
        Dim cntr As Control
        Dim strWert As String

        For Each cntr In contr.Controls
            If Left(cntr.ID, 5) = "Lan__" Or Left(cntr.ID, 3) = "btn" Then
                strWert = "###"
                If TypeOf cntr Is WebControls.Label Then
                    strWert = CType(cntr, WebControls.Label).Text

                ElseIf TypeOf cntr Is WebControls.Button Then
                    strWert = CType(cntr, WebControls.Button).Text

                ElseIf TypeOf cntr Is HtmlControls.HtmlAnchor Then
                    strWert = CType(cntr, HtmlControls.HtmlAnchor).InnerText

                ElseIf TypeOf cntr Is HtmlControls.HtmlGenericControl Then
                    strWert = CType(cntr, HtmlControls.HtmlGenericControl).InnerText
                End If
                If strWert <> "" Then registriereText(strWert, cntr.ID.ToLower, pfad, seitenname, ds)

            End If
            getTextTranslate(cntr, pfad, seitenname, ds)
        Next

    End Sub

    ''' <summary>
    ''' The FeldID loses a trailing suffix when an underscore appears from index 6 on:
    ''' "lan__titel_3" becomes "lan__titel". Numbered copies thus share one German text, and the
    ''' last scanned value wins. The vorkommen check ignores Seite, so with the empty Pfad from
    ''' scanSeite a FeldID recorded for one page gets no row for another.
    ''' </summary>
    Private Sub registriereText(ByVal Wert As String, ByVal FeldID As String, _
           ByVal Pfad As String, ByVal Seite As String, ByVal ds As DataSet)
        Dim row As Data.DataRow
        'Modifiziert als Hack für den Buchstabenderzeit. Zu jeder Seite wird auch die Bildnumer abgelegt. Zur uebersetzung werden aber die FeldIDs auch ohne die bildnumemr registriert.
        If FeldID.Length > 5 Then
            If FeldID.IndexOf("_", 6) > 0 Then FeldID = Left(FeldID, FeldID.LastIndexOf("_"))
        End If
        If Not existsFeldID(FeldID, ds) Then
            'Text bisher noch nicht in der Datenbank
            row = ds.Tables("texte").NewRow
            row("FeldID") = Trim(FeldID)
            row("Wert") = Trim(clsConverter.replaceWhiteSpace(Wert))
            row("Sprache") = "de"
            ds.Tables("texte").Rows.Add(row)
        Else
            Dim rows As DataRow()
            ' DataTable.Select compares strings case-insensitively by default, so 'DE' finds the
            ' 'de' rows existsFeldID checked for.
            rows = ds.Tables("texte").Select("Feldid='" & FeldID & "' AND sprache='DE'")
            rows(0)("Wert") = Trim(clsConverter.replaceWhiteSpace(Wert))
        End If
        If Not existsFeldIDPfad(FeldID, Pfad, ds) Then
            row = ds.Tables("vorkommen").NewRow
            row("FeldID") = Trim(FeldID)
            row("Pfad") = Trim(Pfad)
            row("Seite") = Trim(Seite)
            ds.Tables("vorkommen").Rows.Add(row)
        End If
    End Sub


    ''' <summary>
    ''' Also sees rows added earlier in the same run, since it searches the in-memory table.
    ''' </summary>
    Private Function existsFeldID(ByVal FeldId As String, ByVal ds As DataSet) As Boolean
        Dim rows() As DataRow
        rows = ds.Tables("texte").Select("FeldID='" & FeldId & "' AND sprache='de'")
        If rows.Length = 0 Then
            'noch keine Meldung 
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Same check against vorkommen for the pair FeldID and Pfad.
    ''' </summary>
    Private Function existsFeldIDPfad(ByVal FeldId As String, ByVal pfad As String, ByVal ds As DataSet) As Boolean
        Dim rows() As DataRow
        rows = ds.Tables("vorkommen").Select("FeldID='" & FeldId & "' AND pfad='" & pfad & "'")
        If rows.Length = 0 Then
            'noch keine Meldung 
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' respfad must end with a path separator. Example: "C:\res\" and "en" give
    ''' "C:\res\nornetia.strings.en.resources".
    ''' </summary>
    Public Function createResource(ByVal sprache As String, ByVal dbpfad As String, ByVal respfad As String) As String
        Dim adp As OleDb.OleDbDataAdapter
        Dim row As DataRow
        Dim cmd As OleDb.OleDbCommand
        Dim strfilepath As String

        'ein eventuell vorhandenes Reourcesfile löschen und neu anlegen
        strfilepath = respfad & "nornetia.strings." & sprache & ".resources"
        ' An earlier file for the language is removed so the writer starts empty.
        If System.IO.File.Exists(strfilepath) Then
            System.IO.File.Delete(strfilepath)
        End If

        ' The file content is written when the writer is closed in Finally. A FeldID occurring
        ' twice for the language makes AddResource throw for the duplicate name.
        Dim writer As New ResourceWriter(strfilepath)
        adp = New OleDb.OleDbDataAdapter
        cmd = New OleDb.OleDbCommand
        Dim ds As New DataSet("resources")

        Try

            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                dbpfad & ";Jet OLEDB:Database Password=;"
            cmd.Connection = conn
            ' Only rows of the requested language are read; a Nothing language is sent as "".
            cmd.CommandText = "SELECT FeldID, Wert FROM texte WHERE sprache=?"
            cmd.Parameters.AddWithValue("@Sprache", If(sprache, ""))
            adp.SelectCommand = cmd

            adp.Fill(ds, "texte")
            For Each row In ds.Tables("texte").Rows
                writer.AddResource(row("FeldID").ToString, row("Wert").ToString)
            Next row


        Finally
            adp.Dispose()
            conn.Dispose()
            writer.Close()
            writer.Dispose()
        End Try

        Return strfilepath
    End Function

    ''' <summary>
    ''' Registers the language in Sprachen and seeds it with a copy of every German text under the
    ''' new code. The adapter only holds the command, so the connection is opened explicitly around
    ''' each ExecuteNonQuery. The inserts are not in a transaction: if the copy fails, the Sprachen
    ''' row stays.
    ''' </summary>
    Public Sub SpracheAnlegen(ByVal sprache As String, ByVal spracheBeschreibung As String, ByVal dbpfad As String)
        Dim adp As OleDb.OleDbDataAdapter
        Dim cmd As OleDb.OleDbCommand

        adp = New OleDb.OleDbDataAdapter
        cmd = New OleDb.OleDbCommand

        Try
            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbpfad & _
                  ";Jet OLEDB:Database Password=;"
            cmd.Connection = conn
            cmd.CommandText = "INSERT INTO Sprachen (Sprache, SpracheBeschreibung) VALUES(?, ?)"
            cmd.Parameters.AddWithValue("@Sprache", If(sprache, ""))
            cmd.Parameters.AddWithValue("@SpracheBeschreibung", If(spracheBeschreibung, ""))
            adp.SelectCommand = cmd
            adp.SelectCommand.CommandType = CommandType.Text
            adp.SelectCommand.Connection = conn
            conn.Open()
            adp.SelectCommand.ExecuteNonQuery()
            conn.Close()
            ' OLE DB binds '?' markers by position, so the old parameters are cleared before the
            ' copy statement's single one is added.
            cmd.Parameters.Clear()
            cmd.CommandText = "INSERT INTO Texte (FeldID, Sprache,Wert) SELECT Feldid, ?, Wert FROM texte WHERE sprache='de'"
            cmd.Parameters.AddWithValue("@Sprache", If(sprache, ""))
            adp.SelectCommand = cmd
            adp.SelectCommand.CommandType = CommandType.Text
            adp.SelectCommand.Connection = conn
            conn.Open()
            adp.SelectCommand.ExecuteNonQuery()
            conn.Close()


        Finally
            adp.Dispose()
            conn.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Imports rows with IDText and MeldungText columns as German texte entries. New ids are added
    ''' lowercased and trimmed, and existing ones get their Wert overwritten. The table is then
    ''' written back through command-builder statements.
    ''' </summary>
    Public Sub MoveMeldungenToRDB(ByVal dt As DataTable, ByVal dbpfad As String)
        Dim adp As New OleDbDataAdapter
        Dim cmd As New OleDbCommand
        Dim dtText As New DataTable("Texte")


        Try

            'dtMeldung enthält alle zu übertragenden IDText. Diese unter DE in der RDB eintragen
            '1. DB-Titeldaten öffnen und vorhandene IDText auslesen
            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                  dbpfad & ";Jet OLEDB:Database Password=;"
            cmd.Connection = conn
            cmd.CommandText = "SELECT * FROM Texte"
            adp.SelectCommand = cmd
            Dim ds As New DataSet("resources")
            adp.Fill(ds, "Texte")
            dtText = ds.Tables("Texte")

            '2. Prüfen, welche Datensätze bereits vorhanden sind und welche neu eingefügt werden müssen

            Dim dr, drdatensatz As DataRow

            For Each dr In dt.Rows
                ' ds.Tables("texte") finds "Texte" because DataSet name lookup ignores case when
                ' only one table matches. dtText is that same table, so a repeated IDText updates
                ' the row added earlier instead of adding another.
                If Not existsFeldID(dataToString(dr("IDText")), ds) Then
                    'noch keine Meldung 
                    drdatensatz = dtText.NewRow
                    drdatensatz("FeldID") = Trim(dataToString(dr("IDText"))).ToLower
                    drdatensatz("Sprache") = "de"
                    drdatensatz("Wert") = Trim(replaceWhiteSpace(dataToString(dr("MeldungText"))))
                    dtText.Rows.Add(drdatensatz)
                Else
                    Dim strFeldId As String
                    strFeldId = dataToString(dr("IDText")).ToLower
                    Dim rows As DataRow()
                    rows = ds.Tables("texte").Select("Feldid='" & strFeldId & "' AND sprache='DE'")
                    rows(0)("Wert") = Trim(replaceWhiteSpace(dataToString(dr("MeldungText"))))

                End If
            Next dr

            Dim cbuilder As New OleDbCommandBuilder(adp)
            adp.InsertCommand = cbuilder.GetInsertCommand
            adp.UpdateCommand = cbuilder.GetUpdateCommand
            adp.Update(dtText)

        Catch ex As Exception
            Throw ex
        Finally
            adp.Dispose()
            conn.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Returns all Sprachen rows; a failing Fill propagates after the connection is disposed.
    ''' </summary>
    Public Function getErfassteSprachen(ByVal dbpfad As String) As DataTable
        Dim adp As New OleDbDataAdapter
        Dim cmd As New OleDbCommand
        Dim dt As New DataTable("Sprachen")

        Try

            'jede Sprache, die in der Tabelle Sprachen steht taucht in der Übersetzungsliste in den erwünschten Sprachen auf
            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                  dbpfad & ";Jet OLEDB:Database Password=;"
            cmd.Connection = conn
            cmd.CommandText = "SELECT * FROM Sprachen "
            adp.SelectCommand = cmd
            Dim ds As New DataSet("resources")
            adp.Fill(ds, "Sprachen")
            dt = ds.Tables("Sprachen")


        Finally
            adp.Dispose()
            conn.Dispose()

        End Try
        Return dt

    End Function

End Class
