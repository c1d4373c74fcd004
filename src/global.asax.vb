' Keeps an application-wide registry of live sessions and handles the application's lifecycle and
' error events. At startup it builds a DataTable keyed by SessionID, stores it in
' Application("Sessions"), and deletes leftover *.meltenor files from the export folder.
' Session_Start adds or resets the session's row under the application lock. Session_End deletes
' the session's export file, removes the row under the same lock, and saves the session's folder
' structure. Application_Error keeps the last exception and, when appSettings allow it, mails a
' plain-text report.
Option Strict On
Option Explicit On 

Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Configuration
Imports nornetia.Hilfsklassen
Imports System.Data
Imports System.Web.Mail
Imports System.IO

Public Class [Global]
    Inherits System.Web.HttpApplication

    'Hinweis: Die folgende Prozedur ist für den Microsoft Web Forms-Designer erforderlich.
    'Das Bearbeiten ist mit dem Microsoft Web Forms-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        components = New System.ComponentModel.Container()
        '
    End Sub

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

#End Region

    ''' <summary>
    ''' AppVersion and AppVersionDatum are appended as the final line of every error report mail.
    ''' </summary>
    Public Shared AppVersion As String = "1.04.1"
    Public Shared AppVersionDatum As String = "17.03.2005"
    ''' <summary>
    ''' Set once in Application_Start from the first HttpApplication's Server, then exposed through
    ''' this shared field.
    ''' </summary>
    Public Shared SharedServer As HttpServerUtility
    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)

        SharedServer = Me.Server

        ' The primary key on SessionID lets Rows.Find in Session_Start and Session_End locate a
        ' session's row. Adding a second row with the same ID would throw a constraint exception.
        Dim sessions As New DataTable
        Dim pkeys(0) As DataColumn
        Dim exportDir As String
        sessions.Columns.Add("SessionID", GetType(String))
        pkeys(0) = sessions.Columns(0)

        sessions.Columns.Add("BID", GetType(Integer))
        sessions.Columns.Add("Benutzer", GetType(String))
        sessions.Columns.Add("BenutzerID", GetType(String))
        sessions.Columns.Add("IP", GetType(String))
        sessions.Columns.Add("HostName", GetType(String))
        sessions.Columns.Add("Sessionstart", GetType(DateTime))
        sessions.Columns.Add("LetzterZugriff", GetType(DateTime))
        sessions.Columns.Add("Anmeldung", GetType(Integer))
        sessions.Columns.Add("html", GetType(String))
        sessions.PrimaryKey = pkeys
        Application("Sessions") = sessions

        'alle *.meltenor steuerdateien löschen
        Try
            ' Looks first for an export folder below the application root, then two levels up. If
            ' neither exists, nothing is deleted.
            exportDir = Server.MapPath("./export/")
            If Not Directory.Exists(exportDir) Then
                exportDir = Server.MapPath("../../export/")
            End If
            If Directory.Exists(exportDir) Then
                ' Leftover .meltenor files are removed at startup; any IO error is swallowed so the
                ' application still starts.
                Dim files() As String = Directory.GetFiles(exportDir, "*.meltenor")
                Dim s As String
                For Each s In files
                    If File.Exists(s) Then
                        File.Delete(s)
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' The session ends after 45 idle minutes, and that ending is what runs Session_End below.
        Session.Timeout = 45 'TimeoutWert ist in minuten anzugeben
        ' With no registry in Application state, the session starts without being recorded.
        If Not IsNothing(Application("Sessions")) Then
            Dim dt As DataTable = CType(Application("Sessions"), DataTable)
            ' The lookup and insert happen under the application lock, so they cannot interleave
            ' with another session's start or with Session_End's removal.
            Application.Lock()
            Dim r As DataRow = dt.Rows.Find(Session.SessionID)
            ' An existing row for this ID is reset instead of added twice, which would break the
            ' primary key.
            If IsNothing(r) Then
                r = dt.NewRow
                r("SessionID") = Session.SessionID
                dt.Rows.Add(r)
            End If
            With r
                ' Column lookup by name ignores case here, so "SessionStart" finds the column
                ' added as "Sessionstart". Only SessionID, the two timestamps and Anmeldung are
                ' set; the other columns stay DBNull.
                .Item("SessionStart") = Now()
                .Item("LetzterZugriff") = Now()
                .Item("Anmeldung") = 0
            End With
            Application.UnLock()
        End If


    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        Dim ex As Exception
        Dim mailFrom As String
        Dim mailTo As String
        Dim sMTPServer As String
        Dim mailSubject As String
        Dim mail As MailMessage
        Dim messageBody As String
        Dim myInnerException As Exception

        Try

            ' Get the last error that occured
            ex = Server.GetLastError
            ' With no pending error, the handler does nothing.
            If IsNothing(ex) Then Exit Sub
            ' The exception is stored even when no mail is sent.
            Application("LastError") = ex

            ' Mail goes out only when Feedback reads "true" after trimming, in any case. If the
            ' key is absent, Trim throws and the outer Catch ends the handler silently.
            If System.Configuration.ConfigurationSettings.AppSettings("Feedback").Trim.ToLower = "true" Then
                mailFrom = System.Configuration.ConfigurationSettings.AppSettings("FeedbackSender").Trim
                mailTo = System.Configuration.ConfigurationSettings.AppSettings("FeedbackEMail").Trim
                sMTPServer = System.Configuration.ConfigurationSettings.AppSettings("SMTPServer").Trim

                ' Both sender and recipient must be non-empty. The SMTP server may be empty, in
                ' which case SmtpMail keeps its default server.
                If mailFrom <> "" And mailTo <> "" Then
                    mail = New MailMessage
                    myInnerException = ex.InnerException
                    ' Unhandled page errors usually arrive wrapped, so the inner exception holds
                    ' the real cause. Without one, the exception itself is reported.
                    If IsNothing(myInnerException) Then myInnerException = ex
                    messageBody = "Exception.Message: " & myInnerException.Message & vbNewLine & vbNewLine
                    messageBody = messageBody & "Path: " & Context.Request.Path & vbNewLine & vbNewLine
                    messageBody = messageBody & "RawUrl: " & Context.Request.RawUrl & vbNewLine & vbNewLine
                    messageBody = messageBody & "Exception.Type: " & myInnerException.GetType.ToString & vbNewLine & vbNewLine
                    messageBody = messageBody & "Exception.Source: " & myInnerException.Source & vbNewLine & vbNewLine
                    messageBody = messageBody & "Exception.StackTrace: " & vbNewLine _
                   & myInnerException.StackTrace & vbNewLine & vbNewLine
                    messageBody = messageBody & "Exception.TargetSite: " & myInnerException.TargetSite.ToString & vbNewLine & vbNewLine


                    messageBody = messageBody & "System.Environment.OSVersion: " & System.Environment.OSVersion.ToString & vbNewLine & vbNewLine
                    messageBody = messageBody & "System.Environment.Version: " & System.Environment.Version.ToString & vbNewLine & vbNewLine
                    messageBody = messageBody & "System.Environment.WorkingSet: " & System.Environment.WorkingSet.ToString & vbNewLine & vbNewLine
                    messageBody = messageBody & "WEB Server: " & Context.Request.ServerVariables.Item("SERVER_SOFTWARE") & vbNewLine & vbNewLine


                    messageBody = messageBody & "Meltenor Version: " & AppVersion & " " & AppVersionDatum


                    mail.From = mailFrom
                    mail.To = mailTo
                    mail.Subject = "Meltenor Error"
                    mail.Body = messageBody
                    mail.BodyFormat = MailFormat.Text

                    If sMTPServer <> "" Then SmtpMail.SmtpServer = sMTPServer

                    ' Any failure while building or sending the mail is swallowed, so the error
                    ' handler never raises a second error.
                    SmtpMail.Send(mail)

                End If
            End If

        Catch ex2 As Exception
        End Try

    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' The session manager wraps the ending Session. The export path is read from it before
        ' anything is removed.
        Dim sm As New clsSessionMan(Session)
        Dim fileName As String = sm.Export.ExportFileNamePath
        Dim dt As DataTable
        Dim r As DataRow = Nothing
        ' Session is deleted.
        If fileName <> "" Then
            ' The file is deleted only when the session recorded a path and the file still exists.
            If File.Exists(fileName) Then
                File.Delete(fileName)
            End If
        End If
        If Not IsNothing(Application("Sessions")) Then

            dt = CType(Application("Sessions"), DataTable)
            Application.Lock()
            ' The row is found and removed under the same lock that Session_Start uses to add it.
            r = dt.Rows.Find(Session.SessionID)

            If Not IsNothing(r) Then
                dt.Rows.Remove(r)
            End If
            Application.UnLock()
        End If

        'Ordnerstruktur der Sitzung speichern
        If Not IsNothing(sm.Benutzer) AndAlso Not IsNothing(sm.Ordnerverwaltung) AndAlso Not IsNothing(sm.Ordnerverwaltung.Ordnerverwaltung) Then
            ' The folder elements are saved through the user's DB object only when the user, the
            ' folder manager and its inner object all exist.
            sm.Benutzer.DB.saveOrdner(sm.Ordnerverwaltung.Ordnerverwaltung.saveElements())
        End If
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

End Class
