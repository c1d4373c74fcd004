' Handles the upload of an encrypted export file and loads it as a DataSet for a later matching
' step. On a postback with a chosen file, or when the import button is clicked, u checks the
' password and sets the import type. DatenSichern then decrypts and parses the file and checks
' that it holds a fitting user row. The result is stored in sm.Import.DataSetImport before the
' redirect to importAbgleich.aspx. anzeige decides which import type options are shown, and
' pwdCheck and importTypSetzen read those options afterwards, while errors end up as text in
' lblMeldung.
Imports System.Web.UI
Imports nornetia.Hilfsklassen

Partial Public Class import
    Inherits clsMeltenorPage

#Region " Vom Web Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Web Form Designer erforderlich.
    'Sie kann mit dem Web Form Designer geändert werden. Verwenden Sie
    'nicht den kode-editor, um die anzuzeigende Form zu sätzen
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Übergeben Sie den HTML-Code der Seite mit diesem Methodenaufruf an den Designer.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Postbacks raised by the context help buttons are not treated as imports; they are recognised
    ''' when those button names appear in the posted form.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        sm.validateMe(Me)
        If Not IsPostBack Then
            ' A first visit clears any DataSet left over from an earlier import.
            sm.Import.DataSetImport = Nothing

        End If

        If IsPostBack _
        AndAlso (Request.Item(UcKontextHilfe1.UniqueID & IdSeparator & "btnKontextHilfe") = "" _
        And Request.Item(UcKontextHilfe1.UniqueID & IdSeparator & "btnKontextHilfeAus") = "") Then
            ' When btnImport is in the posted form, btnImport_Click runs u itself, so it is
            ' skipped here to avoid importing twice.
            If uploadImportdatei.Value <> "" And Request.Item("btnImport") = "" Then
                Call u()

            ElseIf uploadImportdatei.Value = "" Then
                lblMeldung.Text = rm.getMeldung("MBitteEineDateiangeben")
            End If

        End If
        Call anzeige()
        sm.abbruchStack.push(Me)
    End Sub

    ''' <summary>
    ''' Sets the option visibility on each request. Admins see the example profile option, and users
    ''' matched in the BenutzerImportBeispielprofileVorschlaege setting see the suggestions option.
    ''' The normal option and the type label appear only if at least one of those is shown, so a
    ''' user with neither sees no type choice at all.
    ''' </summary>
    Private Sub anzeige()

        rbBeispielprofile.Visible = sm.Benutzer.Admin
        Lan__Beispielprofile.Visible = sm.Benutzer.Admin

        Dim arrBenutzer As String = System.Configuration.ConfigurationSettings.AppSettings("BenutzerImportBeispielprofileVorschlaege")


        If clsUtilites.compStrLCase(arrBenutzer, sm.Benutzer.BenutzerID) Then

            rbBeispielprofileVorschlag.Visible = True
            Lan__BeispielprofileVorschlaege.Visible = True
        Else

            rbBeispielprofileVorschlag.Visible = False
            Lan__BeispielprofileVorschlaege.Visible = False
        End If

        If rbBeispielprofileVorschlag.Visible Or rbBeispielprofile.Visible Then
            rbNormal.Visible = True
            Lan__Normal.Visible = True
        Else
            rbNormal.Visible = False
            Lan__Normal.Visible = False
        End If

        Lan__ImportTyp.Visible = rbBeispielprofile.Visible _
                                 Or rbBeispielprofileVorschlag.Visible _
                                 Or rbNormal.Visible
    End Sub

    ''' <summary>
    ''' Reads the whole upload into memory, decrypts it with pwd, and parses the plaintext as XML
    ''' with its inline schema. The result is kept only if the ExportBenutzer table holds the row
    ''' that the current import type requires.
    ''' </summary>
    Private Sub DatenSichern(ByVal pwd As String)

        Dim myCrypto As clsCrypto
        Dim ms As New System.IO.MemoryStream
        Dim msKlar As New System.IO.MemoryStream
        Dim dataStream As System.IO.Stream = uploadImportdatei.PostedFile.InputStream
        Dim streamlaenge As Long = dataStream.Length
        Dim data(CInt(streamlaenge)) As Byte
        dataStream.Seek(0, System.IO.SeekOrigin.Begin)
        dataStream.Read(data, 0, CInt(streamlaenge))
        dataStream.Close()
        ms.Write(data, 0, CInt(streamlaenge))
        ms.Seek(0, System.IO.SeekOrigin.Begin)

        myCrypto = New clsCrypto
        myCrypto.Pwd = pwd
        ' A wrong password or a damaged file surfaces as an exception from here or from ReadXml,
        ' which u turns into a message.
        myCrypto.entschluesseln(ms, msKlar)

        Dim Export As New DataSet("NORNETIAImport")

        Export.Namespace = "NORNETIA"
        Dim x As New System.Xml.XmlTextReader(msKlar)
        ' With no resolver set, external resources referenced by the XML are not fetched.
        x.XmlResolver = Nothing

        Export.ReadXml(x, XmlReadMode.ReadSchema)


        If Export.Tables("ExportBenutzer") Is Nothing Then
            Throw New clsMeltenorException("FMKeineBenutzerinExportdatei")
        End If

        Dim rowsFound As DataRow()

        Select Case sm.Import.importTyp

            Case clsSImport.enumImportTyp.Beispielprofile
                rowsFound = Export.Tables("ExportBenutzer").Select("BenutzerID='jederAdmin'")
            Case clsSImport.enumImportTyp.BeispielprofilVorschlaege
                rowsFound = Export.Tables("ExportBenutzer").Select("BenutzerID='Beispielprofile'")
            Case clsSImport.enumImportTyp.normal
                ' Single quotes are doubled so the ID stays one literal in the filter expression;
                ' for example, O'Brien becomes 'O''Brien'.
                rowsFound = Export.Tables("ExportBenutzer").Select("BenutzerID='" & sm.Benutzer.BenutzerID.ToString.Replace("'", "''") & "'")


        End Select

        If rowsFound.Length = 0 Then
            Throw New clsMeltenorException("FMImportPassenNichtZumBenutzer")
        End If

        ' Stored only after all checks pass, so a failed import leaves the earlier value in place.
        sm.Import.DataSetImport = Export
    End Sub

    ''' <summary>
    ''' When a special option is shown, a password is demanded only if rbNormal is checked; without
    ''' special options it is always demanded. For example, an admin with rbBeispielprofile checked
    ''' gets True even with an empty txtPWD, because u then passes a fixed password.
    ''' </summary>
    Private Function pwdCheck() As Boolean
        If rbBeispielprofileVorschlag.Visible Or rbBeispielprofile.Visible Then

            If rbNormal.Checked Then
                If txtPWD.Text <> "" Then
                    Return True
                End If
            Else
                Return True
            End If
        Else
            If txtPWD.Text <> "" Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Starts from normal and re-checks the admin flag and the configured user list, so a checked
    ''' option alone never raises the type. If both special options qualify, the suggestions type
    ''' wins because it is set last.
    ''' </summary>
    Private Sub importTypSetzen()
        sm.Import.importTyp = clsSImport.enumImportTyp.normal

        If rbBeispielprofile.Checked AndAlso sm.Benutzer.Admin Then
            sm.Import.importTyp = clsSImport.enumImportTyp.Beispielprofile
        End If

        If rbBeispielprofileVorschlag.Checked _
        AndAlso clsUtilites.compStrLCase(System.Configuration.ConfigurationSettings.AppSettings("BenutzerImportBeispielprofileVorschlaege"), sm.Benutzer.BenutzerID) Then
            sm.Import.importTyp = clsSImport.enumImportTyp.BeispielprofilVorschlaege
        End If
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click

        Call u()

    End Sub
    ''' <summary>
    ''' pwdCheck runs before importTypSetzen and the file checks, and the chosen type then selects
    ''' which password DatenSichern receives.
    ''' </summary>
    Public Sub u()
        Try
            If Not pwdCheck() Then
                Throw New clsMeltenorException("FMKennwortFehlt")
            End If
            importTypSetzen()

            If IsNothing(uploadImportdatei.PostedFile) Then
                Throw New clsMeltenorException("MBitteEineDateiangeben")

            End If

            If uploadImportdatei.PostedFile.FileName = "" Then
                Throw New clsMeltenorException("MBitteEineDateiangeben")
            End If

            Select Case sm.Import.importTyp


                Case clsSImport.enumImportTyp.normal
                    DatenSichern(txtPWD.Text)
                Case clsSImport.enumImportTyp.Beispielprofile
                    DatenSichern("<BEISPIELPROFILE_KENNWORT>")

                Case clsSImport.enumImportTyp.BeispielprofilVorschlaege
                    DatenSichern("<VORSCHLAEGE_KENNWORT>")

            End Select

            Response.Redirect("importAbgleich.aspx")
        Catch ex As clsMeltenorException
            ' Known errors carry a message key resolved through rm, while other exceptions show
            ' their raw message with line breaks converted for HTML.
            lblMeldung.Text = rm.getMeldung(ex)
        Catch e As Exception
            lblMeldung.Text = clsConverter.strToHTMLBR(e.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the stream to import.xml two folders above the page's path and rewinds both streams
    ''' afterwards. Any exception raised while writing is discarded, and the file is still closed in
    ''' Finally.
    ''' </summary>
    Private Sub saveStream(ByVal str As System.IO.MemoryStream)
        Dim datei As String
        Dim strdatei As System.IO.FileStream
        Dim intReadBytes As Integer = 0
        Dim bytBuffer(100) As Byte
        datei = Server.MapPath("../../import.xml")
        strdatei = New System.IO.FileStream(datei, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
        Try
            str.WriteTo(strdatei)
            strdatei.Flush()
            strdatei.Seek(0, System.IO.SeekOrigin.Begin)
            str.Seek(0, System.IO.SeekOrigin.Begin)


        Catch
        Finally
            strdatei.Close()
        End Try
    End Sub
End Class
