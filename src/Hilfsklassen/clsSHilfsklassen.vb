' Holds the state objects that carry selections, export and import settings and object lists
' through a session. The clsSL* classes share one base that stores a list, a selected item and the
' session manager. Each subclass shadows Liste and SelectedItem with typed casts over that same
' base storage, so its constructor must put the matching typed list into MyBase.Liste before those
' casts are used. aktualisieren reloads a list through SM.Benutzer.DB, and uses the IDs of the
' matching SucheMan search instead whenever that search reports a selection. clsSObjektWaehlen
' bundles five such lists and answers combined selection questions from their flSelect counts.
Namespace Hilfsklassen

    ''' <summary>
    ''' A plain container that pairs a Rechteverwaltung object with an ID, an ID list string and an
    ''' object type; no code here links these fields to each other.
    ''' </summary>
    Public Class clsSRechteverwaltung

        Public Rechteverwaltung As clsRechteverwaltung
        Private _ID As Integer
        Public Property ID() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal Value As Integer)
                _ID = Value
            End Set
        End Property
        Private _IDListe As String
        Public Property IDListe() As String
            Get
                Return _IDListe
            End Get
            Set(ByVal Value As String)
                _IDListe = Value
            End Set
        End Property

        Private _objektTyp As meltenorObjektTyp
        Public Property ObjektTyp() As meltenorObjektTyp
            Get
                Return _objektTyp
            End Get
            Set(ByVal Value As meltenorObjektTyp)
                _objektTyp = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A data holder for one export run: the target file name and path, the auto-activation switch,
    ''' the messages collected for it and a table of users.
    ''' </summary>
    Public Class clsSExport
        'Pfad zur Exportdatei
        Private _ExportFileName As String
        Public Property ExportFileName() As String
            Get
                Return _ExportFileName
            End Get
            Set(ByVal Value As String)
                _ExportFileName = Value
            End Set
        End Property

        Private _ExportFileNamePath As String
        Public Property ExportFileNamePath() As String
            Get
                Return _ExportFileNamePath
            End Get
            Set(ByVal Value As String)
                _ExportFileNamePath = Value
            End Set
        End Property


        Private _autoaktivivierung As Boolean
        Public Property autoaktivierung() As Boolean
            Get
                Return _autoaktivivierung
            End Get
            Set(ByVal Value As Boolean)
                _autoaktivivierung = Value
            End Set
        End Property

        'Collection von Meldungen, die im Report auto-Aktivierung 
        'erscheinen
        Private _autoaktivivierungMeldung As New Collection
        ''' <summary>
        ''' The getter returns the live collection, so items a caller adds land in this object; the
        ''' field starts as an empty Collection and is Nothing only if a caller sets it so.
        ''' </summary>
        Public Property autoaktivierungMeldung() As Collection
            Get
                Return _autoaktivivierungMeldung
            End Get
            Set(ByVal Value As Collection)
                _autoaktivivierungMeldung = Value
            End Set
        End Property

        'Liste der Benutzer
        Private _DataTableBenutzer As DataTable
        ''' <summary>
        ''' No initializer, so this stays Nothing until a table is assigned.
        ''' </summary>
        Public Property DataTableBenutzer() As DataTable
            Get
                Return _DataTableBenutzer
            End Get
            Set(ByVal Value As DataTable)
                _DataTableBenutzer = Value
            End Set
        End Property

    End Class

    'Wird beim Import wiederverendet
    Public Class clsSImport
        ''' <summary>
        ''' Both fields start unset: DataSetImport is Nothing, and importTyp is 0, which matches
        ''' none of the enum members because they start at 1.
        ''' </summary>
        Public DataSetImport As DataSet
        Public importTyp As enumImportTyp

        Public Enum enumImportTyp
            normal = 1
            Beispielprofile = 2
            BeispielprofilVorschlaege = 3
        End Enum
    End Class

    ' Struktur, die glbobjektWaehlen in eindeutigerweise kennzeichnet
    Public Class clsSObjektWaehlen
        ''' <summary>
        ''' Any of these five lists may be Nothing; ObjektTypAusgewaehlt, ListeAuswahl and
        ''' AnzahlAuswahl each skip a list that is Nothing instead of failing.
        ''' </summary>
        Public KlientenListe As clsSLKlienten
        Public FaehigkeitenListe As clsSLFaehigkeiten
        Public Firmenliste As clsSLFirmen
        Public AnforderungenListe As clsSLAnforderungen
        Public VergleicheListe As clsSLVergleiche

        Private _ObjektWaehlenTyp As owt
        Public Property ObjektWaehlenTyp() As owt
            Get
                Return _ObjektWaehlenTyp
            End Get
            Set(ByVal Value As owt)
                _ObjektWaehlenTyp = Value
            End Set
        End Property

        ''' <summary>
        ''' Starts as meltenorOTUnbekannt, while ObjektAuswahl below has no initializer and starts
        ''' at the enum's zero value.
        ''' </summary>
        Private _aktuelleAuswahlTyp As meltenorObjektTyp = meltenorObjektTyp.meltenorOTUnbekannt
        Public Property aktuelleAuswahlTyp() As meltenorObjektTyp
            Get
                Return _aktuelleAuswahlTyp
            End Get
            Set(ByVal Value As meltenorObjektTyp)
                _aktuelleAuswahlTyp = Value
            End Set
        End Property

        Private _ObjektAuswahl As meltenorObjektTyp
        Public Property ObjektAuswahl() As meltenorObjektTyp
            Get
                Return _ObjektAuswahl
            End Get
            Set(ByVal Value As meltenorObjektTyp)
                _ObjektAuswahl = Value
            End Set
        End Property


        Public ReadOnly Property ObjektTypAusgewaehlt() As meltenorObjektTyp
            Get
                ' Lists are checked in a fixed order, and the first one with exactly one selected
                ' item decides. A list with two or more selected items is passed over, so one
                ' selected Firma plus three selected Anforderungen yields meltenorOTFirma. The result
                ' is meltenorOTUnbekannt when no list has exactly one selected item.
                If Not AnforderungenListe Is Nothing AndAlso AnforderungenListe.Liste.anzAusgewaehlt(DbObjectFlags.flSelect) = 1 Then
                    Return meltenorObjektTyp.meltenorOTAnforderung
                ElseIf Not FaehigkeitenListe Is Nothing AndAlso FaehigkeitenListe.Liste.anzAusgewaehlt(DbObjectFlags.flSelect) = 1 Then
                    Return meltenorObjektTyp.meltenorOTFaehigkeit
                ElseIf Not Firmenliste Is Nothing AndAlso Firmenliste.Liste.anzAusgewaehlt(DbObjectFlags.flSelect) = 1 Then
                    Return meltenorObjektTyp.meltenorOTFirma
                ElseIf Not KlientenListe Is Nothing AndAlso KlientenListe.Liste.anzAusgewaehlt(DbObjectFlags.flSelect) = 1 Then
                    Return meltenorObjektTyp.meltenorOTKlient
                ElseIf Not VergleicheListe Is Nothing AndAlso VergleicheListe.Liste.anzAusgewaehlt(DbObjectFlags.flSelect) = 1 Then
                    Return meltenorObjektTyp.meltenorOTVergleich
                Else
                    Return meltenorObjektTyp.meltenorOTUnbekannt
                End If
            End Get
        End Property

        ''' <summary>
        ''' Joins each non-null list's getListeSelected text in the fixed order Anforderungen,
        ''' Faehigkeiten, Firmen, Klienten, Vergleiche. Example: if Anforderungen yields "", Firmen
        ''' "a" and Klienten "b", the result is "a;b". The result is "" when no list is set or none
        ''' yields text.
        ''' </summary>
        Public Function ListeAuswahl() As String
            Dim erg As String
            Dim tmpListe As String = ""
            If Not AnforderungenListe Is Nothing Then
                erg = AnforderungenListe.Liste.getListeSelected
                ' The separator is added only when both the text so far and the new part are
                ' non-empty, so an empty list leaves no leading, trailing or doubled ";".
                If erg <> "" And tmpListe <> "" Then
                    tmpListe = tmpListe & ";"
                End If
                tmpListe = tmpListe & erg
            End If
            If Not FaehigkeitenListe Is Nothing Then
                erg = FaehigkeitenListe.Liste.getListeSelected
                If erg <> "" And tmpListe <> "" Then
                    tmpListe = tmpListe & ";"
                End If
                tmpListe = tmpListe & erg
            End If
            If Not Firmenliste Is Nothing Then
                erg = Firmenliste.Liste.getListeSelected
                If erg <> "" And tmpListe <> "" Then
                    tmpListe = tmpListe & ";"
                End If
                tmpListe = tmpListe & erg
            End If
            If Not KlientenListe Is Nothing Then
                erg = KlientenListe.Liste.getListeSelected
                If erg <> "" And tmpListe <> "" Then
                    tmpListe = tmpListe & ";"
                End If
                tmpListe = tmpListe & erg
            End If
            If Not VergleicheListe Is Nothing Then
                erg = VergleicheListe.Liste.getListeSelected
                If erg <> "" And tmpListe <> "" Then
                    tmpListe = tmpListe & ";"
                End If
                tmpListe = tmpListe & erg
            End If
            Return tmpListe
        End Function

        ''' <summary>
        ''' Sums the flSelect counts of every non-null list. Unlike ObjektTypAusgewaehlt it does not
        ''' stop at the first list: one selected Firma plus three selected Anforderungen gives 4. A
        ''' result of 1 means the type reported by ObjektTypAusgewaehlt belongs to the only selected
        ''' item.
        ''' </summary>
        Public Function AnzahlAuswahl() As Integer
            Dim anz As Integer = 0
            If Not AnforderungenListe Is Nothing Then anz = anz + AnforderungenListe.Liste.anzAusgewaehlt(DbObjectFlags.flSelect)
            If Not FaehigkeitenListe Is Nothing Then anz = anz + FaehigkeitenListe.Liste.anzAusgewaehlt(DbObjectFlags.flSelect)
            If Not Firmenliste Is Nothing Then anz = anz + Firmenliste.Liste.anzAusgewaehlt(DbObjectFlags.flSelect)
            If Not KlientenListe Is Nothing Then anz = anz + KlientenListe.Liste.anzAusgewaehlt(DbObjectFlags.flSelect)
            If Not VergleicheListe Is Nothing Then anz = anz + VergleicheListe.Liste.anzAusgewaehlt(DbObjectFlags.flSelect)
            Return anz
        End Function

        ''' <summary>
        ''' The members have no explicit values, so they run from 0 to 3 and owtNichts is what
        ''' ObjektWaehlenTyp holds until it is set.
        ''' </summary>
        Public Enum owt
            owtNichts
            owtRechte
            owtExport
            owtOrdner
        End Enum


    End Class

    ''' <summary>
    ''' Keeps users in a DataTable instead of deriving from clsSLBaseDBObject. SelectedID starts at
    ''' -1, and ListeBenutzer starts as an empty table.
    ''' </summary>
    Public Class clsSLBenutzer
        Public Sortierung As String = ""
        Private _SelectedID As Integer = -1
        Public Property SelectedID() As Integer
            Get
                Return _SelectedID
            End Get
            Set(ByVal Value As Integer)
                _SelectedID = Value
            End Set
        End Property

        Public ListeBenutzer As New DataTable
    End Class

    ''' <summary>
    ''' The shared base for the typed selection lists. It holds the current list, an optional
    ''' selected item and the session manager that subclasses use to reload data in aktualisieren.
    ''' </summary>
    Public MustInherit Class clsSLBaseDBObject
        ''' <summary>
        ''' Protected, so subclass constructors can replace it. The base constructor fills it with
        ''' an untyped clsLBaseDBObject, and each subclass constructor overwrites it with its own
        ''' list type.
        ''' </summary>
        Protected _Liste As clsLBaseDBObject
        ''' <summary>
        ''' Stored apart from the list. Nothing here checks that the selected item is a member of
        ''' _Liste.
        ''' </summary>
        Private _BaseDBObject As clsBaseDbObject
        Private _Sortierung As String = ""

        ''' <summary>
        ''' Must be a usable session manager, since every aktualisieren in this file reads SucheMan
        ''' and Benutzer.DB through it.
        ''' </summary>
        Public SM As clsSessionMan

        Public Property Sortierung() As String
            Get
                Return _Sortierung
            End Get
            Set(ByVal Value As String)
                _Sortierung = Value
            End Set
        End Property
        Public Property Liste() As clsLBaseDBObject
            Get
                Return _Liste
            End Get
            Set(ByVal Value As clsLBaseDBObject)
                _Liste = Value
            End Set
        End Property

        Public Property SelectedItem() As clsBaseDbObject
            Get
                Return _BaseDBObject
            End Get
            Set(ByVal Value As clsBaseDbObject)
                _BaseDBObject = Value
            End Set
        End Property
        ''' <summary>
        ''' Write-only. With a non-empty list it takes whatever Liste.Item(Value) returns. With an
        ''' empty list it keeps the current item only if that item's ID equals Value. Example: with
        ''' an empty list and a selected item with ID 5, setting 5 keeps it and setting 0 clears it.
        ''' With neither a list entry nor a current item, nothing changes.
        ''' </summary>
        Public WriteOnly Property SelectedID() As Integer
            Set(ByVal Value As Integer)
                ' Requires Liste to be set; if a caller has assigned Nothing to Liste, this line
                ' throws.
                If Liste.Count > 0 Then
                    _BaseDBObject = Liste.Item(Value)
                ElseIf Not IsNothing(_BaseDBObject) Then
                    If _BaseDBObject.ID <> Value Then
                        _BaseDBObject = Nothing
                    End If
                End If
            End Set
        End Property

        Public Sub New(ByVal aSM As clsSessionMan)
            _Liste = New clsLBaseDBObject
            SM = aSM
        End Sub

        ''' <summary>
        ''' Subclasses must reload Liste here; clsSLMerkmale gives an empty body.
        ''' </summary>
        MustOverride Sub aktualisieren()

    End Class

    ''' <summary>
    ''' The base for the Anforderungen, Faehigkeiten and Vergleiche lists, adding a display mode and
    ''' owner- and right-based reloading.
    ''' </summary>
    Public Class clsSLProfile
        Inherits clsSLBaseDBObject

        Private _AnzeigeModus As Merkmale.clsBogenGenerator.AnzeigeModus

#Region "Browsespezifische Eigenschaften"
        Public Property AnzeigeModus() As Merkmale.clsBogenGenerator.AnzeigeModus
            Get
                Return _AnzeigeModus
            End Get
            Set(ByVal Value As Merkmale.clsBogenGenerator.AnzeigeModus)
                _AnzeigeModus = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter casts the base list. It works only after the constructor has stored a
        ''' clsLProfile or a subclass of it; the untyped list left by the base constructor would
        ''' fail the cast.
        ''' </summary>
        Public Shadows Property Liste() As Profile.clsLProfile
            Get
                Return CType(MyBase.Liste, Profile.clsLProfile)
            End Get
            Set(ByVal Value As Profile.clsLProfile)
                MyBase.Liste = Value
            End Set
        End Property

        Public Shadows Property SelectedItem() As Profile.clsProfil
            Get
                Return CType(MyBase.SelectedItem, Profile.clsProfil)
            End Get
            Set(ByVal Value As Profile.clsProfil)
                MyBase.SelectedItem = Value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Chooses what to load from the runtime type of Me. When the matching search has a
        ''' selection, it loads those IDs with orLESEN and ignores both Besitzer and Recht.
        ''' Otherwise it loads by Recht with Besitzer cast to the owner type: clsFirma for
        ''' Anforderungen and clsKlient for Faehigkeiten. A Besitzer of the other type makes CType
        ''' throw. Any other subclass that does not override this method keeps its list unchanged.
        ''' </summary>
        Public Overridable Overloads Sub aktualisieren(ByVal Besitzer As Profile.clsProfilBesitzer, ByVal Recht As ObjektRecht)
            If TypeOf Me Is clsSLAnforderungen Then
                If SM.SucheMan.SucheAnf.IsAusgewaehlt Then
                    ' The name Liste here binds to clsSLProfile's read-write property, so the
                    ' assignment works even though clsSLAnforderungen and clsSLFaehigkeiten expose
                    ' Liste as read-only.
                    Liste = SM.Benutzer.DB.getLAnforderungen(ObjektRecht.orLESEN, Nothing, SM.SucheMan.SucheAnf.IDs.ToArray, "")
                Else
                    Liste = SM.Benutzer.DB.getLAnforderungen(Recht, CType(Besitzer, Profile.clsFirma))
                End If
            ElseIf TypeOf Me Is clsSLFaehigkeiten Then
                If SM.SucheMan.SucheFae.IsAusgewaehlt Then
                    Liste = SM.Benutzer.DB.getLFaehigkeiten(ObjektRecht.orLESEN, Nothing, SM.SucheMan.SucheFae.IDs.ToArray, "")
                Else
                    Liste = SM.Benutzer.DB.getLFaehigkeiten(Recht, CType(Besitzer, Profile.clsKlient))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Each shorter overload below calls the two-argument overload through Me, so an override
        ''' such as the one in clsSLVergleiche receives these calls too.
        ''' </summary>
        Public Overloads Sub aktualisieren(ByVal Besitzer As Profile.clsProfilBesitzer)
            Me.aktualisieren(Besitzer, ObjektRecht.orLESEN)
        End Sub
        Public Overloads Sub aktualisieren(ByVal Recht As ObjektRecht)
            Me.aktualisieren(Nothing, Recht)
        End Sub
        ''' <summary>
        ''' The parameterless form that base-typed callers reach passes no owner and read access.
        ''' </summary>
        Public Overrides Sub aktualisieren()
            Me.aktualisieren(Nothing, ObjektRecht.orLESEN)
        End Sub

        ''' <summary>
        ''' Replaces the untyped list from the base constructor with a clsLProfile. Subclass
        ''' constructors run after this and replace it again with their own type.
        ''' </summary>
        Public Sub New(ByVal aSM As clsSessionMan)
            MyBase.New(aSM)
            MyBase.Liste = New Profile.clsLProfile
        End Sub

    End Class

    ''' <summary>
    ''' The base for the Firmen and Klienten lists. Its Liste and SelectedItem use Overloads with
    ''' the same signature as the base members, so they hide the base members the way Shadows does
    ''' in the other classes.
    ''' </summary>
    Public Class clsSLProfileBesitzer
        Inherits clsSLBaseDBObject

#Region "Browsespezifische Eigenschaften"
        Public Overloads Property Liste() As Profile.clsLProfileBesitzer
            Get
                Return CType(MyBase.Liste, Profile.clsLProfileBesitzer)
            End Get
            Set(ByVal Value As Profile.clsLProfileBesitzer)
                MyBase.Liste = Value
            End Set
        End Property

        Public Overloads Property SelectedItem() As Profile.clsProfilBesitzer
            Get
                Return CType(MyBase.SelectedItem, Profile.clsProfilBesitzer)
            End Get
            Set(ByVal Value As Profile.clsProfilBesitzer)
                MyBase.SelectedItem = Value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Firmen and Klienten follow the same rule as the profile lists: a search selection loads
        ''' those IDs with orLESEN and ignores Recht; otherwise the list is loaded by Recht. There
        ''' is no owner parameter at this level.
        ''' </summary>
        Public Overloads Sub aktualisieren(ByVal Recht As ObjektRecht)
            If TypeOf Me Is clsSLFirmen Then
                If SM.SucheMan.SucheFirma.IsAusgewaehlt Then
                    Liste = SM.Benutzer.DB.getLFirmen(ObjektRecht.orLESEN, SM.SucheMan.SucheFirma.IDs.ToArray, "")
                Else
                    Liste = SM.Benutzer.DB.getLFirmen(Recht)
                End If
            ElseIf TypeOf Me Is clsSLKlienten Then
                If SM.SucheMan.SucheKlient.IsAusgewaehlt Then
                    Liste = SM.Benutzer.DB.getLKlienten(ObjektRecht.orLESEN, SM.SucheMan.SucheKlient.IDs.ToArray, "")
                Else
                    Liste = SM.Benutzer.DB.getLKlienten(Recht)
                End If
            End If
        End Sub
        Public Overrides Sub aktualisieren()
            Me.aktualisieren(ObjektRecht.orLESEN)
        End Sub

        Public Sub New(ByVal aSM As clsSessionMan)
            MyBase.New(aSM)
            MyBase.Liste = New Profile.clsLProfileBesitzer
        End Sub
    End Class

    ''' <summary>
    ''' Liste is read-only here, so a new list reaches a clsSLFirmen only through the setters of its
    ''' base classes, such as in clsSLProfileBesitzer.aktualisieren.
    ''' </summary>
    Public Class clsSLFirmen
        Inherits clsSLProfileBesitzer

        Public Shadows Property SelectedItem() As Profile.clsFirma
            Get
                Return CType(MyBase.SelectedItem, Profile.clsFirma)
            End Get
            Set(ByVal Value As Profile.clsFirma)
                MyBase.SelectedItem = Value
            End Set
        End Property

        Public Shadows ReadOnly Property Liste() As Profile.clsLFirmen
            Get
                Return CType(MyBase.Liste, Profile.clsLFirmen)
            End Get
        End Property
        Public Sub New(ByVal aSM As clsSessionMan)
            MyBase.New(aSM)
            MyBase.Liste = New Profile.clsLFirmen
        End Sub
    End Class

    Public Class clsSLAnforderungen
        Inherits clsSLProfile

        Public Shadows Property SelectedItem() As Profile.clsAnforderung
            Get
                Return CType(MyBase.SelectedItem, Profile.clsAnforderung)
            End Get
            Set(ByVal Value As Profile.clsAnforderung)
                MyBase.SelectedItem = Value
            End Set
        End Property

        Public Shadows ReadOnly Property Liste() As Profile.clsLAnforderungen
            Get
                Return CType(MyBase.Liste, Profile.clsLAnforderungen)
            End Get
        End Property

        ''' <summary>
        ''' Loads the Anforderungen that belong to the firm returned by getBeispielFirma. Unlike
        ''' aktualisieren, the given recht is used with the search IDs as well, instead of being
        ''' forced to orLESEN.
        ''' </summary>
        Public Sub beispielProfileLaden(Optional ByVal recht As ObjektRecht = ObjektRecht.orLESEN)
            Dim Firma As Profile.clsFirma = SM.Benutzer.DB.getBeispielFirma
            If Firma Is Nothing Then
                ' With no such firm, the current list object is emptied in place instead of being
                ' replaced, so any code holding that same list object also sees it empty.
                MyBase.Liste.Clear()
            Else
                If SM.SucheMan.SucheBeisp.IsAusgewaehlt Then
                    MyBase.Liste = SM.Benutzer.DB.getLAnforderungen(recht, Firma, SM.SucheMan.SucheBeisp.IDs.ToArray, "")
                Else
                    MyBase.Liste = SM.Benutzer.DB.getLAnforderungen(recht, Firma)
                End If
            End If
        End Sub

        Public Sub New(ByVal aSM As clsSessionMan)
            MyBase.New(aSM)
            MyBase.Liste = New Profile.clsLAnforderungen
        End Sub
    End Class

    Public Class clsSLKlienten
        Inherits clsSLProfileBesitzer

        Public Shadows Property SelectedItem() As Profile.clsKlient
            Get
                Return CType(MyBase.SelectedItem, Profile.clsKlient)
            End Get
            Set(ByVal Value As Profile.clsKlient)
                MyBase.SelectedItem = Value
            End Set
        End Property

        Public Shadows ReadOnly Property Liste() As Profile.clsLKlienten
            Get
                Return CType(MyBase.Liste, Profile.clsLKlienten)
            End Get
        End Property
        Public Sub New(ByVal aSM As clsSessionMan)
            MyBase.New(aSM)
            MyBase.Liste = New Profile.clsLKlienten
        End Sub

    End Class

    Public Class clsSLFaehigkeiten
        Inherits clsSLProfile

        Public Shadows Property SelectedItem() As Profile.clsFaehigkeit
            Get
                Return CType(MyBase.SelectedItem, Profile.clsFaehigkeit)
            End Get
            Set(ByVal Value As Profile.clsFaehigkeit)
                MyBase.SelectedItem = Value
            End Set
        End Property

        Public Shadows ReadOnly Property Liste() As Profile.clsLFaehigkeiten
            Get
                Return CType(MyBase.Liste, Profile.clsLFaehigkeiten)
            End Get
        End Property

        Public Sub New(ByVal aSM As clsSessionMan)
            MyBase.New(aSM)
            MyBase.Liste = New Profile.clsLFaehigkeiten
        End Sub

    End Class

    ''' <summary>
    ''' Lists comparisons and also references two profile lists, one for each side. The
    ''' flSelectLinks and flSelectRechts flags on their items are counted separately from the
    ''' flSelect flag that clsSObjektWaehlen uses.
    ''' </summary>
    Public Class clsSLVergleiche
        Inherits clsSLProfile
        Public AlleWaehlen As Boolean
        Private _TemporaereSortierung As String = ""
        Private _Seite As SeiteTyp
        ''' <summary>
        ''' Starts as pvtNone. A non-search reload passes this value to getLVergleiche.
        ''' </summary>
        Private _ProfilVergleichTyp As Profile.clsVergleich.pvTyp = Profile.clsVergleich.pvTyp.pvtNone
        Private _ProfileLinks As clsSLProfile
        Private _ProfileRechts As clsSLProfile

        Public Shadows Property Liste() As Profile.clsLVergleiche
            Get
                Return CType(MyBase.Liste, Profile.clsLVergleiche)
            End Get
            Set(ByVal Value As Profile.clsLVergleiche)
                MyBase.Liste = Value
            End Set
        End Property

        Public Property TemporaereSortierung() As String
            Get
                Return _TemporaereSortierung
            End Get
            Set(ByVal Value As String)
                _TemporaereSortierung = Value
            End Set
        End Property

        Public Property Seite() As SeiteTyp
            Get
                Return _Seite
            End Get
            Set(ByVal Value As SeiteTyp)
                _Seite = Value
            End Set
        End Property

        Public Property ProfilVergleichTyp() As Profile.clsVergleich.pvTyp
            Get
                Return _ProfilVergleichTyp
            End Get
            Set(ByVal Value As Profile.clsVergleich.pvTyp)
                _ProfilVergleichTyp = Value
            End Set
        End Property

        ''' <summary>
        ''' Counts the items in ProfileLinks' list whose flSelectLinks flag is set, using the item's
        ''' default indexed property. ProfileLinks must be assigned first or the loop throws. The
        ''' matching count on the right side is kept in AusgewaehltRechts.
        ''' </summary>
        Public ReadOnly Property AusgewaehltLinks() As Integer
            Get
                Dim anz As Integer = 0
                Dim dbobject As clsBaseDbObject
                For Each dbobject In ProfileLinks.Liste.GetValueList
                    If dbobject(DbObjectFlags.flSelectLinks) Then
                        anz = anz + 1
                    End If
                Next
                Return anz
            End Get
        End Property

        ''' <summary>
        ''' Mirrors AusgewaehltLinks for ProfileRechts and the flSelectRechts flag; ProfileRechts
        ''' must be assigned first.
        ''' </summary>
        Public ReadOnly Property AusgewaehltRechts() As Integer
            Get
                Dim anz As Integer = 0
                Dim dbobject As clsBaseDbObject
                For Each dbobject In ProfileRechts.Liste.GetValueList
                    If dbobject(DbObjectFlags.flSelectRechts) Then
                        anz = anz + 1
                    End If
                Next
                Return anz
            End Get
        End Property

        Public Property ProfileLinks() As clsSLProfile
            Get
                Return _ProfileLinks
            End Get
            Set(ByVal Value As clsSLProfile)
                _ProfileLinks = Value
            End Set
        End Property
        Public Property ProfileRechts() As clsSLProfile
            Get
                Return _ProfileRechts
            End Get
            Set(ByVal Value As clsSLProfile)
                _ProfileRechts = Value
            End Set
        End Property

        Public Sub New(ByVal aSM As clsSessionMan)
            MyBase.New(aSM)
            MyBase.Liste = New Profile.clsLVergleiche
        End Sub

        ''' <summary>
        ''' Ignores both Besitzer and Recht and always reads with orLESEN. A search selection loads
        ''' those IDs with pvtNone as the type filter; otherwise the list is loaded by the current
        ''' ProfilVergleichTyp.
        ''' </summary>
        Public Overloads Overrides Sub aktualisieren(ByVal Besitzer As Profile.clsProfilBesitzer, ByVal Recht As ObjektRecht)
            If SM.SucheMan.SucheVer.IsAusgewaehlt Then
                Liste = SM.Benutzer.DB.getLVergleiche(ObjektRecht.orLESEN, SM.SucheMan.SucheVer.IDs.ToArray, "", Profile.clsVergleich.pvTyp.pvtNone)
            Else
                Liste = SM.Benutzer.DB.getLVergleiche(ObjektRecht.orLESEN, ProfilVergleichTyp)
            End If
        End Sub

        Public Enum SeiteTyp
            stLinks
            stRechts
        End Enum

    End Class

    ''' <summary>
    ''' Does not reload itself: aktualisieren is empty, so its contents change only when a caller
    ''' assigns Liste.
    ''' </summary>
    Public Class clsSLMerkmale
        Inherits clsSLBaseDBObject

        Public Shadows Property Liste() As Merkmale.clsLMerkmale
            Get
                Return CType(MyBase.Liste, Merkmale.clsLMerkmale)
            End Get
            Set(ByVal Value As Merkmale.clsLMerkmale)
                MyBase.Liste = Value
                ' Resets the selection through the base SelectedID setter. A non-empty new list
                ' gives Liste.Item(0). An empty one clears the previous item unless that item's ID
                ' is 0.
                SelectedID = 0
            End Set
        End Property

        Public Overrides Sub aktualisieren()
        End Sub

        Public Sub New(ByVal aSM As clsSessionMan)
            MyBase.New(aSM)
            MyBase.Liste = New Merkmale.clsLMerkmale
        End Sub
    End Class

End Namespace
