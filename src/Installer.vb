' Custom installer for a web application under IIS, run by the setup through the Commit, Rollback
' and Uninstall overrides. Commit checks the setup parameters, finds the IIS site whose binding
' has the given port and runs aspnet_regiis. On confirmation it then sets up the virtual
' directory's anonymous account and MIME map and grants file rights with cacls, and finally it can
' open the start URL. Rollback and Uninstall revoke those rights and delete the IIS application.
' The fields ComputerName, DefUser and DomainController are shared state: ComputerName is read
' from the parameters first, and setUsers must then run before any helper that reads DefUser or
' DomainController.
Option Explicit On 
Option Strict Off

Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.IO

<RunInstallerAttribute(True)> Public Class Installer
    Inherits System.Configuration.Install.Installer

    Private components As System.ComponentModel.IContainer

    Private DefUser As String
    Private DomainController As Boolean = False
    Private ComputerName As String


    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Component Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: Die Prozedur ist für den Komponenten-Designer erforderlich.
        'Daher nicht in der Codebereichsfunktion ändern.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Komponenten-Designer erforderlich.
    'Sie kann mit dem Komponenten-Designer geändert werden.
    'Bitte nicht im Code-Editor ändern.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Public Overrides Sub Commit(ByVal stateSaver As System.Collections.IDictionary)

        Dim TargetDir As String
        Dim VirtualDir As String
        Dim Meldung As String
        Dim Port As String
        Dim PCTyp As String

        ' Context.Parameters holds the values passed to this custom action by the setup.
        TargetDir = Context.Parameters.Item("TargetDir")
        ' Backslashes become slashes because the name goes into IIS metabase paths and the start
        ' URL, e.g. "sub\meltenor" gives "sub/meltenor". The VirtualDir parameter must be present, since
        ' Replace runs before the empty check.
        VirtualDir = Context.Parameters.Item("VirtualDir").Replace("\", "/")
        Port = Context.Parameters.Item("Port")
        PCTyp = Context.Parameters.Item("PCTyp")

        ' The base commit runs before the parameter checks, so a missing value is reported only
        ' after it.
        MyBase.Commit(stateSaver)

        ' Kept in a field because setUsers, the cacls helpers and getASPTempDIR all read it.
        ComputerName = Context.Parameters.Item("ComputerName")
        ' Each check first shows the message and then throws InstallException, which ends Commit
        ' at that point.
        If ComputerName = "" Then
            Meldung = "Es ist keine PC-Name spezifiziert"
            MsgBox(Meldung, , "Meltenor")
            Throw New InstallException(Meldung)
        End If

        If VirtualDir = "" Then
            Meldung = "Es ist kein virtuelles Verzeichnis spezifiziert"
            MsgBox(Meldung, , "Meltenor")
            Throw New InstallException(Meldung)
        End If

        If TargetDir = "" Then
            Meldung = "Es ist kein Verzeichnis spezifiziert"
            MsgBox(Meldung, , "Meltenor")
            Throw New InstallException(Meldung)
        End If

        If Port = "" Then
            Meldung = "Es ist kein Port spezifiziert"
            MsgBox(Meldung, , "Meltenor")
            Throw New InstallException(Meldung)
        End If

        ' findWebServerNum shows its own message and throws InstallException when no site matches,
        ' so nothing below runs in that case.
        Dim WebServerNum As Integer = findWebServerNum(Port)
        iisRegistrationPruefen(WebServerNum, VirtualDir)

        ' Must come before userExists and anwendungKonfigurieren, since both rely on DefUser.
        setUsers()
        If MsgBox("Soll die Webanwendung konfiguriert werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Meltenor") = MsgBoxResult.Yes Then

            ' Without the account the user may go on without configuration; answering No aborts
            ' with InstallException.
            If Not userExists(DefUser) Then

                Meldung = "Vordefiniertes Benutzerkonto " + DefUser + " wurde nicht gefunden"
                Meldung += vbCrLf + "Es ist nicht möglich die Anwendung automatisch zu konfigurieren"

                If MsgBox(Meldung + vbCrLf + "Möchten Sie die Installation weiter laufen lassen?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Meltenor") = MsgBoxResult.No Then
                    Throw New InstallException(Meldung)
                End If

            Else

                anwendungKonfigurieren(WebServerNum, TargetDir, VirtualDir)

            End If
        End If


        If MsgBox("Wollen Sie die Webanwendung starten?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Meltenor") = MsgBoxResult.Yes Then

            Dim URL As String
            Dim ComputerNameStartUrl As String = ComputerName

            Try

                Dim tcpClient As New System.Net.Sockets.TcpClient(ComputerNameStartUrl, CInt(Port))
                tcpClient.Close()

            Catch

                ComputerNameStartUrl = "localhost"

            End Try


            URL = "http://" + ComputerNameStartUrl + ":" + Port + "/" + VirtualDir

            Dim browser As New System.Diagnostics.Process

            ' Starting a URL as a process opens it with the shell's default handler for http.
            System.Diagnostics.Process.Start(URL)

        End If

    End Sub

    ''' <summary>
    ''' Sets DomainController when the registry ProductType is "LanmanNT", compared
    ''' case-insensitively, and builds DefUser as "&lt;ComputerName&gt;/IUSR_&lt;ComputerName&gt;",
    ''' e.g. "SRV1/IUSR_SRV1". The slash form is what userExists and the cacls helpers convert from.
    ''' </summary>
    Private Sub setUsers()

        Dim lProduktTyp As String

        Dim rkOptionen As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Control\ProductOptions")
        lProduktTyp = CStr(rkOptionen.GetValue("ProductType"))
        rkOptionen.Close()

        If lProduktTyp.ToLower = "lanmannt" Then DomainController = True

        DefUser = ComputerName + "/" + "IUSR_" + ComputerName

    End Sub

    ''' <summary>
    ''' Reads the same parameters as Commit, but returns silently instead of throwing when
    ''' VirtualDir or Port is empty. Rights are revoked before the IIS application is deleted.
    ''' </summary>
    Public Overrides Sub Rollback(ByVal stateSaver As System.Collections.IDictionary)

        Dim TargetDir As String
        Dim VirtualDir As String
        Dim Port As String

        VirtualDir = Context.Parameters.Item("VirtualDir").Replace("\", "/")
        TargetDir = Context.Parameters.Item("TargetDir")
        Port = Context.Parameters.Item("Port")

        MyBase.Rollback(stateSaver)

        ComputerName = Context.Parameters.Item("ComputerName")

        If VirtualDir = "" Then
            Exit Sub
        End If


        If Port = "" Then
            Exit Sub
        End If

        Dim WebServerNum As Integer = findWebServerNum(Port)

        setUsers()

        removeBerechtigungen(TargetDir)
        anwendungLoeschen(WebServerNum, VirtualDir)

    End Sub

    Public Overrides Sub Uninstall(ByVal stateSaver As System.Collections.IDictionary)

        Dim TargetDir As String
        Dim VirtualDir As String
        Dim Port As String

        VirtualDir = Context.Parameters.Item("VirtualDir").Replace("\", "/")
        TargetDir = Context.Parameters.Item("TargetDir")
        Port = Context.Parameters.Item("Port")

        MyBase.Uninstall(stateSaver)

        ComputerName = Context.Parameters.Item("ComputerName")

        If VirtualDir = "" Then
            Exit Sub
        End If


        If Port = "" Then
            Exit Sub
        End If

        setUsers()

        removeBerechtigungen(TargetDir)
        ' Here the rights are already revoked before the site lookup, so they are removed even if
        ' findWebServerNum then throws.
        Dim WebServerNum As Integer = findWebServerNum(Port)
        anwendungLoeschen(WebServerNum, VirtualDir)

    End Sub

    Private Function userExists(ByVal User As String) As Boolean

        'Auf Fehler reagieren
        On Error Resume Next

        'Benutzerobjekt ermitteln
        Dim objUser As Object = GetObject("WinNT://" + User.Replace("\", "/") + ",user")

        'Fehler oder Benutzerobjekt ist ungültig
        If Err.Number <> 0 Or IsNothing(objUser) Then Return False

        Return True

    End Function

    Private Sub anwendungKonfigurieren(ByVal WebServerNum As Integer, ByVal TargetDir As String, ByVal VirtualDir As String)

        Dim Konfig As Boolean = False

        Dim objService As Object = GetObject("IIS://localhost/W3SVC/" + WebServerNum.ToString + "/ROOT/" + VirtualDir)

        ' Nur Benutzer vom gleichen Rechner erlauben
        objService.AnonymousUserName = DefUser.Replace(ComputerName + "/", "")
        ' The account name set above drops the computer prefix, e.g. "SRV1/IUSR_SRV1" becomes
        ' "IUSR_SRV1". With password sync IIS supplies the account's password itself.
        objService.AnonymousPasswordSync = True
        objService.AuthAnonymous = True


        ' GetEx returns the whole MimeMap list as an array of MimeMap objects.
        Dim x As Object = objService.GetEx("MimeMap")

        Dim y As Object = CreateObject("MimeMap")
        Dim z As Integer

        ' Looks for an existing .meltenor entry so a reinstall adds no duplicate. The comparison is
        ' case-sensitive.
        For Each y In x
            If y.Extension = ".meltenor" Then
                Konfig = True
                Exit For
            End If
        Next

        If Not Konfig Then

            ' Appends one slot while ReDim Preserve keeps the existing entries, e.g. ten entries
            ' (UBound 9) put the new one at index 10.
            z = UBound(x) + 1
            ReDim Preserve x(z)
            x(z) = CreateObject("MimeMap")
            x(z).Extension = ".meltenor"
            x(z).MimeType = "application/octet-stream"

            ' PutEx with 2 replaces the whole property with x, which is why every existing entry
            ' has to stay in the array.
            objService.PutEx(2, "MimeMap", x)

        End If

        'Write the metabase change to disk
        objService.SetInfo()

        ' File rights are granted only after the metabase change has been saved.
        addBerechtigungen(TargetDir)

    End Sub

    ''' <summary>
    ''' Any error from the bind or from AppDeleteRecursive is swallowed, so Rollback and Uninstall
    ''' go on when the directory does not exist.
    ''' </summary>
    Private Sub anwendungLoeschen(ByVal WebServerNum As Integer, ByVal VirtualDir As String)

        Try

            ' Service-Objekt ermitteln
            Dim objVDir As Object = GetObject("IIS://localhost/W3SVC/" + WebServerNum.ToString + "/ROOT/" + VirtualDir)

            If Not IsNothing(objVDir) Then
                objVDir.AppDeleteRecursive()
            End If

        Catch

            ' Wenn das virtuelle Verzeichnis nicht existiert ist das ok

        End Try

    End Sub

    ''' <summary>
    ''' Looks through the children of W3SVC, considers only IIsWebServer objects and the first entry
    ''' of each ServerBindings. A binding ":8080:" splits into "", "8080" and "", so index 1 is the
    ''' port, compared as a string. The site number comes from the object's Name, e.g. "1".
    ''' </summary>
    Private Function findWebServerNum(ByVal Port As String) As Integer

        Dim Meldung As String = "Webserver wurde nicht gefunden"

        Try

            Dim objIIS As Object = GetObject("IIS://localhost/W3svc")
            Dim objVDir As Object
            Dim Binding As String
            Dim Ergebnis As Integer

            For Each objVDir In objIIS
                If objVDir.class = "IIsWebServer" Then

                    Binding = CStr(objVDir.ServerBindings(0)(0))

                    Select Case Binding.Split(":"c)(1)

                        Case Port

                            findWebServerNum = CInt(objVDir.Name)
                            Exit Function

                    End Select

                End If

            Next

            ' Reaching the loop's end means no site matched; this throw and every other error,
            ' such as a binding without a colon, end in the same message and InstallException.
            Throw New Exception(Meldung)

        Catch ex As Exception

            MsgBox(Meldung, vbCritical + vbOKOnly, "Meltenor")
            Throw New InstallException(Meldung)

        End Try

    End Function


    ''' <summary>
    ''' lTestOk is False, so on each Commit aspnet_regiis -i runs whenever the executable exists,
    ''' and only a warning is shown when it is missing.
    ''' </summary>
    Private Sub iisRegistrationPruefen(ByVal WebServerNum As Integer, ByVal VirtDir As String)

        Dim lRegistrierungsProgramm As String
        Dim lKommando As String

        Dim lTestOk As Boolean = False

        ' Problem: ASP .Net nicht registriert
        If Not lTestOk Then

            lRegistrierungsProgramm = getFrameworkPfad() + "aspnet_regiis.exe"
            If File.Exists(lRegistrierungsProgramm) Then

                MsgBox("ASP .Net wird jetzt registriert", , "Meltenor")

                'ASP .Net neu laden
                lKommando = lRegistrierungsProgramm.Replace("\", "\\")
                lKommando += " -i"
                ' Wait True with timeout -1 blocks until aspnet_regiis has exited.
                Shell(lKommando, AppWinStyle.NormalFocus, True, -1)

            Else

                MsgBox("ASP .Net kann nicht registriert werden." + vbCrLf + "Die Datei " + lRegistrierungsProgramm + " wurde nicht gefunden." + vbCrLf + "Ohne Registrierung funktioniert MELTENOR möglicherweise nicht korrekt.", , "Meltenor")

            End If
        End If

    End Sub

    ''' <summary>
    ''' DateiName must end with a backslash. E.g. "C:\Meltenor\" grants read on "C:\Meltenor" and change on
    ''' "C:\Meltenor\db", "C:\Meltenor\alteDb" and "C:\Meltenor\Export".
    ''' </summary>
    Private Sub addBerechtigungen(ByVal DateiName As String)
        ' Substring removes the trailing backslash, so the base folder is named without it.
        addBerechtigung(DateiName.Substring(0, DateiName.Length - 1), DefUser, "r")
        addBerechtigung(DateiName + "db", DefUser, "c")
        addBerechtigung(DateiName + "alteDb", DefUser, "c")
        addBerechtigung(DateiName + "Export", DefUser, "c")

        ' Failures in getASPTempDIR or getFrameworkPfad are swallowed here, so the rights on the
        ' application folders stay granted.
        Try
            'Achtung ! Microsoft verwendet im Download "Microsoft Windows 2000 ASP.NET Performance Guidance" eine etwas andere Konstruktion
            'Scheinbar gibt es dafür 4 Varianten
            'Ausgehend von Benutzer-Verzeichnis heißt das Temp-Verzeichnis
            'a) Local Settings\Temp (wurde bisher verwendet)
            '   Dieses Verzeichnis wird in der neueren Version jetzt nicht mehr berücksichtigt
            'b) Temp
            'c) Anwendungsdaten\Temp
            'd) Lokale Einstellungen\Temp
            addBerechtigung(getASPTempDIR(), DefUser, "c")
            addBerechtigung(getFrameworkPfad() + "Temporary ASP.NET Files", DefUser, "c")
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Revokes the rights that addBerechtigungen grants; DateiName must likewise end with a
    ''' backslash.
    ''' </summary>
    Private Sub removeBerechtigungen(ByVal DateiName As String)
        removeBerechtigung(DateiName.Substring(0, DateiName.Length - 1), DefUser)
        removeBerechtigung(DateiName + "db", DefUser)
        removeBerechtigung(DateiName + "altedb", DefUser)
        removeBerechtigung(DateiName + "export", DefUser)

        Try
            'Achtung ! Microsoft verwendet im Download "Microsoft Windows 2000 ASP.NET Performance Guidance" eine etwas andere Konstruktion
            'Scheinbar gibt es dafür 4 Varianten
            'Ausgehend von Benutzer-Verzeichnis heißt das Temp-Verzeichnis
            'a) Local Settings\Temp (wurde bisher verwendet)
            '   Dieses Verzeichnis wird in der neueren Version jetzt nicht mehr berücksichtigt
            'b) Temp
            'c) Anwendungsdaten\Temp
            'd) Lokale Einstellungen\Temp
            removeBerechtigung(getASPTempDIR(), DefUser)
            removeBerechtigung(getFrameworkPfad() + "Temporary ASP.NET Files", DefUser)
        Catch

        End Try
    End Sub


    ''' <summary>
    ''' cacls with /t works through all subfolders and files, /e edits the existing ACL instead of
    ''' replacing it, and /r revokes the user's rights. On a domain controller the prefix is
    ''' removed, e.g. "SRV1/IUSR_SRV1" becomes "SRV1\IUSR_SRV1" and then "IUSR_SRV1". The command
    ''' runs hidden and is waited for.
    ''' </summary>
    Private Sub removeBerechtigung(ByVal DateiName As String, ByVal UserName As String)
        Dim Command As String
        Dim User As String

        User = UserName.Replace("/", "\")
        If DomainController Then
            User = User.Replace(ComputerName + "\", "")
        End If

        Command = "cacls """ + DateiName + """ /t /e /r " + User
        Shell(Command, AppWinStyle.Hide, True, -1)
    End Sub

    Private Sub addBerechtigung(ByVal DateiName As String, ByVal UserName As String, ByVal Berechtigung As String)
        Dim Command As String
        Dim User As String

        User = UserName.Replace("/", "\")
        If DomainController Then
            User = User.Replace(ComputerName + "\", "")
        End If

        ' /g grants the right given in Berechtigung, "r" for read or "c" for change, e.g. cacls
        ' "C:\Meltenor\db" /t /e /g SRV1\IUSR_SRV1:c.
        Command = "cacls """ + DateiName + """ /t /e /g " + User + ":" + Berechtigung
        Shell(Command, AppWinStyle.Hide, True, -1)
    End Sub

    ''' <summary>
    ''' Reads HKLM\SOFTWARE\Microsoft\ASP.NET: RootVer names the version subkey whose Path value is
    ''' the framework folder. The result always ends with a backslash so callers can append file
    ''' names directly, e.g. "C:\Fw" becomes "C:\Fw\".
    ''' </summary>
    Public Function getFrameworkPfad() As String

        Dim rkLocalMachine As RegistryKey
        Dim rkAspNet As RegistryKey
        Dim rkPfad As RegistryKey

        rkLocalMachine = Microsoft.Win32.Registry.LocalMachine
        rkAspNet = rkLocalMachine.OpenSubKey("SOFTWARE\Microsoft\ASP.NET")
        ' Without the ASP.NET key the result is "\" and the trimming below is skipped.
        If IsNothing(rkAspNet) Then Return "\"

        ' Die aktuelle Version ermitteln
        Dim lVersion As String = CStr(rkAspNet.GetValue("RootVer"))
        ' Falls die Version noch nicht bekannt ist die älteste Version raussuchen
        If IsNothing(lVersion) Then

            ' Without RootVer the subkeys are tried in registry order until one has a Path. If
            ' none has, Trim turns Nothing into "" and the result becomes "\".
            For Each s As String In rkAspNet.GetSubKeyNames

                lVersion = s
                rkPfad = rkAspNet.OpenSubKey(lVersion)
                getFrameworkPfad = CStr(rkPfad.GetValue("Path"))
                rkPfad.Close()
                If Not IsNothing(getFrameworkPfad) Then Exit For

            Next

        Else

            rkPfad = rkAspNet.OpenSubKey(lVersion)

            If IsNothing(rkPfad) Then
                getFrameworkPfad = ""
            Else
                getFrameworkPfad = CStr(rkPfad.GetValue("Path"))
                rkPfad.Close()
            End If

        End If
        rkAspNet.Close()

        ' Den auszugebenden Pfad zurechtmachen
        getFrameworkPfad = Trim(getFrameworkPfad)
        If Right(getFrameworkPfad, 1) <> "\" Then
            getFrameworkPfad += "\"
        End If

    End Function

    ''' <summary>
    ''' Lowercases the local application data folder, replaces its last part with "temp" and then
    ''' swaps the user folder for the computer name plus "aspnet". E.g. with user "admin" and
    ''' computer "SRV1", "c:\p\admin\a\b" becomes "c:\p\admin\a\temp" and then
    ''' "c:\p\SRV1\aspnet\a\temp". The computer name keeps its case.
    ''' </summary>
    Private Function getASPTempDIR() As String
        getASPTempDIR = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData).ToLower
        getASPTempDIR = getASPTempDIR.Substring(0, getASPTempDIR.LastIndexOf("\"c) + 1) + "temp"

        'Für Win 98 anpassen
        getASPTempDIR = getASPTempDIR.Replace("\" + Environment.UserName.ToLower + "\", "\" + ComputerName + "\aspnet\")

    End Function

End Class
