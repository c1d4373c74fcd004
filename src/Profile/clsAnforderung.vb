Namespace Profile

    ''' <summary>
    ''' Requirement profile for a job at a company, whose owner is the company. Each setter below
    ''' marks the object modified only when the value actually differs.
    ''' </summary>
    Public Class clsAnforderung
        Inherits clsProfil

#Region " Datendeklarationen "
#Region "Eigenschaften"
        ' Firma
        Private _FirmaAbteilung As String
        ''' <summary>
        ''' Starts as the company's industry value, copied in by the constructor; assigning Branche
        ''' later lets the requirement differ from its company without changing the company.
        ''' </summary>
        Private _Branche As String
        Private _BrancheDetail As String
        Private _Betriebsgroesse As String
        ''' <summary>
        ''' Holds whatever text the caller passes. It is not split or checked, and it is kept apart
        ''' from _Telefon, so setting one never changes the other.
        ''' </summary>
        Private _Ansprechpartner As String ' Name, Telefon
        Private _Telefon As String
        ' Tätigkeit
        Private _Taetigkeit As String
        ''' <summary>
        ''' Each field from here down is only written through its property setter, so writes inside
        ''' the class also mark the object modified. Assigning a field directly would skip that
        ''' marking.
        ''' </summary>
        Private _Beruf As String
        Private _Fachrichtung As String
        Private _Arbeitsaufgabe As String
        Private _Arbeitsorte As String
        Private _Arbeitsmarkt As String
        Private _EinzelneAufgaben As String
        Private _NotwendigeQualifikationen As String
        Private _NotQualDetail As String
        Private _FormaleQualifikationen As String
        Private _LohnGehalt As String
        Private _Arbeitsmittel As String
#End Region

#Region " Pointers "
#End Region
#End Region

#Region " Eigenschaften "
#Region "Projektdaten"
        ''' <summary>
        ''' Another name for the ID of the base profile.
        ''' </summary>
        Public Property AID() As Integer
            Get
                ' AID and ID share one storage in the base profile, so a value written through
                ' either name is read back through both.
                Return MyBase.ID
            End Get
            Set(ByVal value As Integer)
                ' Unlike the string setters below, this setter has no change check of its own. Any
                ' State handling for a new ID is left to the base ID property.
                ID = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed value that lets code working with the clsProfil base type tell a requirement
        ''' profile apart from other profile kinds.
        ''' </summary>
        Public Overrides ReadOnly Property Typ() As ProfilTyp
            Get
                Return clsProfil.ProfilTyp.ptAnforderung
            End Get
        End Property

        ''' <summary>
        ''' Example: with Taetigkeit "Schweißer" the result is "Schweißer, " followed by the date.
        ''' If Taetigkeit was never set, &amp; treats Nothing as empty, so the text starts with ",
        ''' ".
        ''' </summary>
        Public Overrides ReadOnly Property Anzeige() As String
            Get
                ' Taetigkeit, a comma, then Stand in the short date format of the current culture.
                Return AnzeigeOhneStand & ", " & Stand.ToShortDateString
            End Get
        End Property

        Public Overrides ReadOnly Property AnzeigeOhneStand() As String
            Get
                ' Returns the raw field, which is Nothing until Taetigkeit is assigned, so callers
                ' should not assume a non-empty string.
                Return Taetigkeit
            End Get
        End Property

        ' Firma
        Public Property Firma() As clsFirma
            Get
                ' CType throws InvalidCastException if Besitzer holds anything other than a
                ' clsFirma or Nothing.
                Return CType(Besitzer, clsFirma)
            End Get
            Set(ByVal value As clsFirma)
                ' Writes the owner directly with no change check, so swapping companies does not
                ' set State here. Nothing is accepted; afterwards FirmenName gives "" and Benutzer
                ' fails.
                Besitzer = value
            End Set
        End Property
        ''' <summary>
        ''' Reads Firma twice, and each read repeats the cast from Besitzer.
        ''' </summary>
        Public ReadOnly Property FirmenName() As String
            Get
                ' Empty string when no company is attached.
                If Not IsNothing(Firma) Then Return Firma.FirmaAbteilung
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The user is taken from the owning company and is not stored on the requirement.
        ''' Reassigning Firma therefore changes which user this profile reports.
        ''' </summary>
        Protected Overrides ReadOnly Property Benutzer() As nornetia.Datenbank.clsBenutzer
            Get
                ' Besitzer must be set before the user is requested.
                Return Besitzer.Benutzer
            End Get
        End Property
#End Region

        ' Firma
        Public Property FirmaAbteilung() As String
            Get
                Return _FirmaAbteilung
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing and "" as equal, so swapping one for the
                ' other does not mark the object modified. State is only ever raised here, never
                ' reset.
                If _FirmaAbteilung <> value Then
                    Me.State = ObjectState.osModified
                End If
                ' The assignment runs even when the comparison found no difference. Replacing ""
                ' with Nothing is still stored, but State is left as it was.
                _FirmaAbteilung = value
            End Set
        End Property

        Public Property Branche() As String
            Get
                Return _Branche
            End Get
            Set(ByVal value As String)
                ' Comparing against the value copied from the company means that restoring the
                ' company's own industry text after an edit does not clear osModified again.
                If _Branche <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Branche = value
            End Set
        End Property

        Public Property BrancheDetail() As String
            Get
                Return _BrancheDetail
            End Get
            Set(ByVal value As String)
                ' Same change check as Branche. The constructor also runs this setter, so a
                ' non-empty company value already marks a new object modified.
                If _BrancheDetail <> value Then
                    Me.State = ObjectState.osModified
                End If
                _BrancheDetail = value
            End Set
        End Property

        Public Property Betriebsgroesse() As String
            Get
                Return _Betriebsgroesse
            End Get
            Set(ByVal value As String)
                ' Free text like the other company fields, so no size classes or ranges are
                ' enforced here.
                If _Betriebsgroesse <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Betriebsgroesse = value
            End Set
        End Property

        Public Property Ansprechpartner() As String
            Get
                Return _Ansprechpartner
            End Get
            Set(ByVal value As String)
                ' Independent of Telefon. Changing the contact name alone marks the object
                ' modified even if the phone number stays the same.
                If _Ansprechpartner <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Ansprechpartner = value
            End Set
        End Property

        Public Property Telefon() As String
            Get
                Return _Telefon
            End Get
            Set(ByVal value As String)
                ' Stored as plain text, so no phone-number format is checked.
                If _Telefon <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Telefon = value
            End Set
        End Property

        ' Tätigkeit
        Public Property Taetigkeit() As String
            Get
                Return _Taetigkeit
            End Get
            Set(ByVal value As String)
                ' Anzeige and AnzeigeOhneStand read this value, so any change here also changes
                ' the display text of the profile.
                If _Taetigkeit <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Taetigkeit = value
            End Set
        End Property

        Public Property Beruf() As String
            Get
                Return _Beruf
            End Get
            Set(ByVal value As String)
                ' Beruf, Fachrichtung and Arbeitsaufgabe are stored independently. Setting one
                ' never fills in or clears another.
                If _Beruf <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Beruf = value
            End Set
        End Property

        Public Property Fachrichtung() As String
            Get
                Return _Fachrichtung
            End Get
            Set(ByVal value As String)
                If _Fachrichtung <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Fachrichtung = value
            End Set
        End Property

        Public Property Arbeitsaufgabe() As String
            Get
                Return _Arbeitsaufgabe
            End Get
            Set(ByVal value As String)
                If _Arbeitsaufgabe <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Arbeitsaufgabe = value
            End Set
        End Property

        Public Property Arbeitsorte() As String
            Get
                Return _Arbeitsorte
            End Get
            Set(ByVal value As String)
                ' Several places are kept in one string, and this class neither splits nor
                ' validates them.
                If _Arbeitsorte <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Arbeitsorte = value
            End Set
        End Property

        Public Property Arbeitsmarkt() As String
            Get
                Return _Arbeitsmarkt
            End Get
            Set(ByVal value As String)
                If _Arbeitsmarkt <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Arbeitsmarkt = value
            End Set
        End Property

        Public Property EinzelneAufgaben() As String
            Get
                Return _EinzelneAufgaben
            End Get
            Set(ByVal value As String)
                ' Same change check as the fields above. The comparison is on the whole text, so
                ' any edit inside a long list of tasks counts as a modification.
                If _EinzelneAufgaben <> value Then
                    Me.State = ObjectState.osModified
                End If
                _EinzelneAufgaben = value
            End Set
        End Property

        Public Property NotwendigeQualifikationen() As String
            Get
                Return _NotwendigeQualifikationen
            End Get
            Set(ByVal value As String)
                ' Kept apart from NotQualDetail, so the short entry and its detail text can change
                ' independently.
                If _NotwendigeQualifikationen <> value Then
                    Me.State = ObjectState.osModified
                End If
                _NotwendigeQualifikationen = value
            End Set
        End Property

        Public Property NotQualDetail() As String
            Get
                Return _NotQualDetail
            End Get
            Set(ByVal value As String)
                ' A change to the detail alone still marks the whole requirement modified.
                If _NotQualDetail <> value Then
                    Me.State = ObjectState.osModified
                End If
                _NotQualDetail = value
            End Set
        End Property

        Public Property FormaleQualifikationen() As String
            Get
                Return _FormaleQualifikationen
            End Get
            Set(ByVal value As String)
                If _FormaleQualifikationen <> value Then
                    Me.State = ObjectState.osModified
                End If
                _FormaleQualifikationen = value
            End Set
        End Property

        Public Property LohnGehalt() As String
            Get
                Return _LohnGehalt
            End Get
            Set(ByVal value As String)
                ' Pay is held as text, not a number, so no parsing, currency handling or range
                ' check happens here.
                If _LohnGehalt <> value Then
                    Me.State = ObjectState.osModified
                End If
                _LohnGehalt = value
            End Set
        End Property

        Public Property Arbeitsmittel() As String
            Get
                Return _Arbeitsmittel
            End Get
            Set(ByVal value As String)
                ' Last of the requirement fields. It follows the same rule of raising State only
                ' when the stored text actually changes.
                If _Arbeitsmittel <> value Then
                    Me.State = ObjectState.osModified
                End If
                _Arbeitsmittel = value
            End Set
        End Property
#End Region

#Region " Konstruktoren "
        ''' <summary>
        ''' The fields start as Nothing, so any company value that is not Nothing or "" differs and
        ''' sets State to osModified. Example: if the company's Branche is "Handel", the new
        ''' requirement leaves the constructor already marked modified. If all three company values
        ''' are empty, State is left as the base constructor set it.
        ''' </summary>
        Public Sub New(ByVal aFirma As clsFirma)
            ' aFirma must not be Nothing. It becomes the owner, and its industry and size are
            ' copied below through the setters, so the change check also applies to these
            ' defaults.
            MyBase.New(aFirma)

            ' Daten der Firma übernehmen
            Branche = aFirma.Branche
            ' The three copies are independent, so their order does not matter. Each one runs the
            ' same change check on its own.
            BrancheDetail = aFirma.BrancheDetail
            Betriebsgroesse = aFirma.Betriebsgroesse
        End Sub
#End Region

    End Class
End Namespace
