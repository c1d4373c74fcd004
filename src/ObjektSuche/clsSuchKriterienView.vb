' Renders the criteria of a clsSuche as nested WebForms panels of input rows and, after a
' postback, reads the posted values back into those criteria. getKriterienView draws one block per
' existing criterion, numbered by its position, plus a blank block numbered -1 for a new
' criterion; getKriteriumTemplate stacks an operator row, the rows specific to the search type and
' the shared date and free-text rows. kriterienEingabeBearbeiten must be given the form values
' posted from that view: it finds each field by the same "Kriterium:<field>:<index>" IDs,
' overwrites every existing criterion in place, and appends the -1 block as a new criterion only
' when it carries a value. Any change to an ID, an index or the set of fields drawn for a type has
' to be made on both sides.
Imports nornetia.Hilfsklassen
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace ObjektSuche
Public Class clsSuchKriterienView
    ''' <summary>
    ''' The flag handed to each call is whether the previous call returned a panel. So the first
    ''' criterion never gets und/oder buttons, and neither does a criterion that follows one drawn
    ''' as nothing. With S.LeereKriterienAnzeigen False, a criterion whose fields are all unset
    ''' yields Nothing and leaves no trace in the result.
    ''' </summary>
    Public Function getKriterienView(ByVal S As clsSuche) As Panel

        Dim Resul As New Panel
        Dim LastTemplate As Panel
        ' With no criteria the loop is skipped, and the result holds only the blank -1 block,
        ' without und/oder buttons.
        For i = 0 To S.Count - 1

            ' LastTemplate starts as Nothing, so index 0 is drawn without operator buttons. It is
            ' overwritten on each pass, so the flag only reflects the criterion just before.
            LastTemplate = getKriteriumTemplate(Not (IsNothing(LastTemplate)), S(i), S.Typ, i, S.LeereKriterienAnzeigen)
            If Not (IsNothing(LastTemplate)) Then Resul.Controls.Add(LastTemplate)


        Next

        ' Passing Nothing as the criterion and True for empty fields forces the blank block to
        ' show every field of the search type with index -1. These are the IDs
        ' kriterienEingabeBearbeiten reads after its loop.
        LastTemplate = getKriteriumTemplate(Not (IsNothing(LastTemplate)), Nothing, S.Typ, -1, True)
        If Not (IsNothing(LastTemplate)) Then Resul.Controls.Add(LastTemplate)

        Return Resul
    End Function
    ''' <summary>
    ''' Builds the block for one criterion in a fixed order: operator row, then the rows of the
    ''' search type, then the shared rows. K reaches the typed builders by implicit conversion, so
    ''' its runtime type must match S or the conversion fails with an InvalidCastException. Nothing
    ''' passes through unchanged.
    ''' </summary>
    Private Function getKriteriumTemplate(ByVal AndOrAnzeigen As Boolean, ByVal K As clsSuchKriterium, ByVal S As SuchTyp, ByVal Index As Integer, ByVal LeereKriterienAnzeigen As Boolean) As Panel
        Dim Resul As New Panel
        Dim BaseTemplate As Panel
        Dim OpTemplate As Panel
        Dim CustomTemplate As Panel
        Dim InsertedSomething As Boolean = False
        ' When K is Nothing and empty fields are hidden, nothing is built: the template locals
        ' stay Nothing and the method returns Nothing.
        If Not (IsNothing(K)) Or LeereKriterienAnzeigen Then
            ' The operator row is built up front but kept only if at least one content row
            ' follows.
            OpTemplate = getOperatorTemplate(AndOrAnzeigen, K, Index)
            ' A type outside these six cases leaves CustomTemplate Nothing, so only the shared
            ' rows are drawn.
            Select Case S
                Case SuchTyp.stFirma : CustomTemplate = getKriteriumTemplateFirma(K, Index, LeereKriterienAnzeigen)
                Case SuchTyp.stAnforderung : CustomTemplate = getKriteriumTemplateAnf(K, Index, LeereKriterienAnzeigen)
                Case SuchTyp.stBeispielProfile : CustomTemplate = getKriteriumTemplateBeisp(K, Index, LeereKriterienAnzeigen)
                Case SuchTyp.stKlient : CustomTemplate = getKriteriumTemplateKlient(K, Index, LeereKriterienAnzeigen)
                Case SuchTyp.stFaehigkeit : CustomTemplate = getKriteriumTemplateFae(K, Index, LeereKriterienAnzeigen)
                Case SuchTyp.stVergleich : CustomTemplate = getKriteriumTemplateVer(K, Index, LeereKriterienAnzeigen)
            End Select

            BaseTemplate = getBaseKriteriumTemplate(K, Index, LeereKriterienAnzeigen)

        End If


        ' The operator row is dropped together with its block. A criterion whose fields are all
        ' hidden therefore shows no und/oder or nicht controls either, and nothing is posted for
        ' them.
        If (Not (IsNothing(CustomTemplate)) Or
            Not (IsNothing(BaseTemplate))) Then Resul.Controls.Add(OpTemplate)
        If Not (IsNothing(CustomTemplate)) Then Resul.Controls.Add(CustomTemplate)
        If Not (IsNothing(BaseTemplate)) Then Resul.Controls.Add(BaseTemplate)


        If Resul.Controls.Count > 0 Then Return Resul

        Return Nothing
    End Function
    ''' <summary>
    ''' Draws the logical operators for one criterion: optional und/oder radio buttons, followed by
    ''' the nicht checkbox, all inside the field column.
    ''' </summary>
    Private Function getOperatorTemplate(ByVal AndOrAnzeigen As Boolean, ByVal K As clsSuchKriterium, ByVal Index As Integer) As Panel
        Dim P As New Panel
        P.CssClass = "cformRow"

        ' The label column stays empty so that the operator controls line up with the input fields
        ' of the rows below.
        Dim LOuter As New Label
        LOuter.CssClass = "clabel"
        P.Controls.Add(LOuter)

        Dim LInner As New Label
        LInner.CssClass = "ctextfield"
        P.Controls.Add(LInner)

        If AndOrAnzeigen Then
            Dim CBUND As New RadioButton
            ' The buttons post under their group name "Kriterium:Operator:i" with their ID as
            ' value; the read side casts the part after the colon. With index 3 the oder button
            ' has ID "3:2", which is read back as 2. The ID format and the 1/2 suffixes must stay
            ' in step with that parsing and with the und/oder operator values.
            CBUND.ID = CStr(Index) & ":" & 1
            CBUND.GroupName = "Kriterium:Operator:" & Index
            LInner.Controls.Add(CBUND)

            Dim L1 As New Label
            ' Every label and input ID carries the index so that IDs stay distinct across blocks;
            ' ASP.NET rejects duplicate IDs inside one naming container.
            L1.ID = "Lan__Und_" & Index
            L1.Text = "und"
            LInner.Controls.Add(L1)

            Dim CBODER As New RadioButton
            CBODER.ID = CStr(Index) & ":" & 2
            CBODER.GroupName = "Kriterium:Operator:" & Index
            LInner.Controls.Add(CBODER)

            Dim L2 As New Label
            L2.ID = "Lan__Oder_" & Index
            L2.Text = "oder"
            LInner.Controls.Add(L2)
            If Not (IsNothing(K)) Then
                ' Oder is checked only when the stored operator equals loOr. Any other value,
                ' loNoOperator included, leaves und checked, so after a round trip such a
                ' criterion comes back with the und button's value.
                CBODER.Checked = K.Operator.Operator = LogOperatop.loOr
                CBUND.Checked = Not (CBODER.Checked)


            Else
                ' A new block defaults to und.
                CBODER.Checked = False
                CBUND.Checked = True
            End If

            Dim L3 As New Label
            L3.Text = "&nbsp;&nbsp;&nbsp;&nbsp;"
            LInner.Controls.Add(L3)
        End If


        ' The nicht checkbox appears in every operator row, including index 0 and the -1 block.
        Dim CBNicht As New CheckBox
        CBNicht.ID = "Kriterium:Nicht:" & Index
        If Not (IsNothing(K)) Then CBNicht.Checked = K.Operator.Negation
        LInner.Controls.Add(CBNicht)


        Dim L As New Label
        L.ID = "Lan__Nicht_" & Index
        L.Text = "nicht"
        LInner.Controls.Add(L)

        Return P
    End Function
    ''' <summary>
    ''' Draws the rows shared by every search type: the Stand date, the Erstellt am von/bis range,
    ''' and the free-text row with its Bemerkungen checkbox. A row is skipped only when K exists,
    ''' its value is unset and empty fields are hidden. Unset means a date whose year is below 2 or
    ''' a string equal to "". Returns Nothing if no row was added.
    ''' </summary>
    Private Function getBaseKriteriumTemplate(ByVal K As clsSuchKriterium, ByVal Index As Integer, ByVal LeereKriterienAnzeigen As Boolean) As Panel
        Dim P, POuter As Panel
        Dim Resul As New Panel
        If Not (IsNothing(K)) Or LeereKriterienAnzeigen Then
            Dim LInner, LOuter, LBetween As Label
            Dim InsertedSomething As Boolean

            InsertedSomething = True
            ' And and AndAlso share one precedence level and bind left to right, so this reads (K
            ' exists AndAlso year < 2) And not LeereKriterienAnzeigen. The short circuit keeps
            ' K.Stand from being read when K is Nothing.
            If Not (IsNothing(K)) AndAlso K.Stand.Year < 2 And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then

                POuter = New Panel
                POuter.CssClass = "cformRow"


                LOuter = New Label
                LOuter.CssClass = "clabel"
                LOuter.ID = "Lan__Stand_" & Index
                LOuter.Text = "Stand"
                POuter.Controls.Add(LOuter)

                LInner = New Label
                LInner.CssClass = "ctextfield"
                POuter.Controls.Add(LInner)


                Dim TBTag, TBMonat As TextBox
                TBTag = New TextBox
                TBTag.CssClass = "ctext3Stellen"
                ' MaxLength becomes the browser's input limit: 2 characters for day and month, 4
                ' for the year.
                TBTag.MaxLength = 2
                TBTag.ID = "Kriterium:TagStand:" & Index
                LInner.Controls.Add(TBTag)

                TBMonat = New TextBox
                TBMonat.CssClass = "ctext3Stellen"
                TBMonat.MaxLength = 2
                TBMonat.ID = "Kriterium:MonatStand:" & Index
                LInner.Controls.Add(TBMonat)


                Dim TBJahr As New TextBox
                TBJahr.CssClass = "ctext4Stellen"
                TBJahr.MaxLength = 4
                TBJahr.ID = "Kriterium:JahrStand:" & Index
                LInner.Controls.Add(TBJahr)

                ' Year > 1 marks a set date, since the default Date has year 1. Day and month are
                ' written without padding, so day 5 shows as "5".
                If Not (IsNothing(K)) AndAlso K.Stand.Year > 1 Then
                    TBTag.Text = K.Stand.Day.ToString
                    TBMonat.Text = K.Stand.Month.ToString
                    TBJahr.Text = K.Stand.Year.ToString
                End If

                LInner.Controls.Add(New LiteralControl("&nbsp;"))

                LBetween = New Label
                LBetween.ID = "Lan__DatumsFormat_S" & Index
                LBetween.Text = "(tt-mm-jjjj)"
                LInner.Controls.Add(LBetween)

                Resul.Controls.Add(POuter)

            End If

            InsertedSomething = True
            ' The range row appears when either end is set. The inner checks below then draw only
            ' the ends that are set, so with only Bis set the row holds just "bis" and its three
            ' boxes.
            If Not (IsNothing(K)) AndAlso K.ErstelltAmVon.Year < 2 AndAlso K.ErstelltAmBis.Year < 2 And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then

                POuter = New Panel
                POuter.CssClass = "cformRow"


                LOuter = New Label
                LOuter.CssClass = "clabel"
                LOuter.ID = "Lan__ErstelltAm_" & Index
                LOuter.Text = "Erstellt am"
                POuter.Controls.Add(LOuter)

                LInner = New Label
                LInner.CssClass = "ctextfield"
                POuter.Controls.Add(LInner)


                InsertedSomething = True
                If Not (IsNothing(K)) AndAlso K.ErstelltAmVon.Year < 2 And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
                If InsertedSomething Then


                    Dim TBTag, TBMonat As TextBox
                    TBTag = New TextBox
                    TBTag.CssClass = "ctext3Stellen"
                    TBTag.MaxLength = 2
                    TBTag.ID = "Kriterium:TagVon:" & Index
                    LInner.Controls.Add(TBTag)

                    TBMonat = New TextBox
                    TBMonat.CssClass = "ctext3Stellen"
                    TBMonat.MaxLength = 2
                    TBMonat.ID = "Kriterium:MonatVon:" & Index
                    LInner.Controls.Add(TBMonat)


                    Dim TBJahr As New TextBox
                    TBJahr.CssClass = "ctext4Stellen"
                    TBJahr.MaxLength = 4
                    TBJahr.ID = "Kriterium:JahrVon:" & Index
                    LInner.Controls.Add(TBJahr)

                    If Not (IsNothing(K)) AndAlso K.ErstelltAmVon.Year > 1 Then
                        TBTag.Text = K.ErstelltAmVon.Day.ToString
                        TBMonat.Text = K.ErstelltAmVon.Month.ToString
                        TBJahr.Text = K.ErstelltAmVon.Year.ToString
                    End If

                    LInner.Controls.Add(New LiteralControl("&nbsp;"))


                End If


                InsertedSomething = True
                ' The "bis" label belongs to the Bis boxes and disappears with them.
                If Not (IsNothing(K)) AndAlso K.ErstelltAmBis.Year < 2 And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
                If InsertedSomething Then

                    LBetween = New Label
                    LBetween.ID = "Lan__Bis_" & Index
                    LBetween.Text = "bis"
                    LInner.Controls.Add(LBetween)
                    LInner.Controls.Add(New LiteralControl("&nbsp;"))


                    Dim TBTag, TBMonat As TextBox
                    TBTag = New TextBox
                    TBTag.CssClass = "ctext3Stellen"
                    TBTag.MaxLength = 2
                    TBTag.ID = "Kriterium:TagBis:" & Index
                    LInner.Controls.Add(TBTag)

                    TBMonat = New TextBox
                    TBMonat.CssClass = "ctext3Stellen"
                    TBMonat.MaxLength = 2
                    TBMonat.ID = "Kriterium:MonatBis:" & Index
                    LInner.Controls.Add(TBMonat)


                    Dim TBJahr As New TextBox
                    TBJahr.CssClass = "ctext4Stellen"
                    TBJahr.MaxLength = 4
                    TBJahr.ID = "Kriterium:JahrBis:" & Index
                    LInner.Controls.Add(TBJahr)

                    If Not (IsNothing(K)) AndAlso K.ErstelltAmBis.Year > 1 Then
                        TBTag.Text = K.ErstelltAmBis.Day.ToString
                        TBMonat.Text = K.ErstelltAmBis.Month.ToString
                        TBJahr.Text = K.ErstelltAmBis.Year.ToString
                    End If

                    LInner.Controls.Add(New LiteralControl("&nbsp;"))


                End If

                ' The format hint closes the row whichever ends were drawn.
                LBetween = New Label
                LBetween.ID = "Lan__DatumsFormat_B" & Index
                LBetween.Text = "(tt-mm-jjjj)"
                LInner.Controls.Add(LBetween)


                Resul.Controls.Add(POuter)

            End If

            InsertedSomething = True
            ' VB's = treats Nothing as equal to "", so a FreiText of Nothing also counts as unset
            ' here.
            If Not (IsNothing(K)) AndAlso K.FreiText = "" And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then


                P = New Panel
                P.CssClass = "cformRow"

                LOuter = New Label
                LOuter.CssClass = "clabel"
                LOuter.ID = "Lan__Beliebig_" & Index
                LOuter.Text = "in den beliebigen Feldern"
                P.Controls.Add(LOuter)

                LInner = New Label
                LInner.CssClass = "ctextfield"
                Dim TBFT As New TextBox
                TBFT.CssClass = "ctextbreit"
                TBFT.MaxLength = 250
                TBFT.ID = "Kriterium:FreiText:" & Index
                LInner.Controls.Add(TBFT)
                If Not (IsNothing(K)) Then TBFT.Text = K.FreiText
                LInner.Controls.Add(New LiteralControl("<br>"))


                ' The Bemerkungen checkbox lives in the free-text row, so it is drawn only when
                ' that row is. When the row is hidden, no value for it is posted.
                Dim CB As New CheckBox
                CB.ID = "Kriterium:InBemerkungen:" & Index
                LInner.Controls.Add(CB)
                If Not (IsNothing(K)) Then CB.Checked = K.InBemerkungen


                LBetween = New Label
                LBetween.ID = "Lan__SowieBem_" & Index
                LBetween.Text = "sowie in den Bemerkungen"
                LInner.Controls.Add(LBetween)


                P.Controls.Add(LInner)

                Resul.Controls.Add(P)

            End If

        End If

        If Resul.Controls.Count > 0 Then Return Resul

        Return Nothing

    End Function
    ''' <summary>
    ''' Returns a single Firma row, or Nothing when K exists with an empty Firma and empty fields
    ''' are hidden. getKriteriumTemplateAnf calls it too, so both types share this row and its
    ''' "Kriterium:Firma:" ID.
    ''' </summary>
    Private Function getKriteriumTemplateFirma(ByVal K As clsSuchKriteriumFirma, ByVal Index As Integer, ByVal LeereKriterienAnzeigen As Boolean) As Panel

        Dim InsertedSomething As Boolean = False
        Dim P As Panel = Nothing
        If Not (IsNothing(K)) Or LeereKriterienAnzeigen Then

            InsertedSomething = True
            If Not (IsNothing(K)) AndAlso K.Firma = "" And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then

                P = New Panel
                P.CssClass = "cformRow"


                Dim LOuter As New Label
                LOuter.CssClass = "clabel"
                LOuter.ID = "Lan__Firma_" & Index
                LOuter.Text = "Firma"
                P.Controls.Add(LOuter)

                Dim LInner As New Label
                LInner.CssClass = "ctextfield"
                Dim TB As New TextBox
                TB.ID = "Kriterium:Firma:" & Index
                TB.CssClass = "ctextbreit"
                TB.MaxLength = 250
                LInner.Controls.Add(TB)
                If Not (IsNothing(K)) Then TB.Text = K.Firma
                P.Controls.Add(LInner)

            End If


        End If

        If Not (IsNothing(P)) Then Return P

        Return Nothing
    End Function
    ''' <summary>
    ''' Stacks the Firma row and a Tätigkeit row, and returns Nothing when both are skipped. The
    ''' Anforderung criterion is passed where a clsSuchKriteriumFirma is expected, so it must
    ''' convert to that type.
    ''' </summary>
    Private Function getKriteriumTemplateAnf(ByVal K As clsSuchKriteriumAnforderung, ByVal Index As Integer, ByVal LeereKriterienAnzeigen As Boolean) As Panel
        Dim Resul As New Panel
        Dim P As Panel
        Dim InsertedSomething As Boolean = False
        If Not (IsNothing(K)) Or LeereKriterienAnzeigen Then

            P = getKriteriumTemplateFirma(K, Index, LeereKriterienAnzeigen)
            If Not (IsNothing(P)) Then Resul.Controls.Add(P)

            InsertedSomething = True
            If Not (IsNothing(K)) AndAlso K.Taetigkeit = "" And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then

                P = New Panel
                P.CssClass = "cformRow"

                Dim L As New Label
                L.CssClass = "clabel"
                L.ID = "Lan__Taetigkeit_" & Index
                L.Text = "Tätigkeit"
                P.Controls.Add(L)

                Dim LInner As New Label
                LInner.CssClass = "ctextfield"
                Dim TB As New TextBox
                TB.ID = "Kriterium:Taetigkeit:" & Index
                TB.CssClass = "ctextbreit"
                TB.MaxLength = 250
                LInner.Controls.Add(TB)
                If Not (IsNothing(K)) Then TB.Text = K.Taetigkeit
                P.Controls.Add(LInner)
                Resul.Controls.Add(P)


            End If

        End If

        If Resul.Controls.Count > 0 Then Return Resul

        Return Nothing

    End Function
    ''' <summary>
    ''' Draws the same Tätigkeit row as getKriteriumTemplateAnf, with the same IDs, but no Firma
    ''' row. kriterienEingabeBearbeiten therefore reads only Tätigkeit for this type.
    ''' </summary>
    Private Function getKriteriumTemplateBeisp(ByVal K As clsSuchKriteriumAnforderung, ByVal Index As Integer, ByVal LeereKriterienAnzeigen As Boolean) As Panel
        Dim Resul As New Panel
        Dim P As Panel
        Dim InsertedSomething As Boolean = False
        If Not (IsNothing(K)) Or LeereKriterienAnzeigen Then

            InsertedSomething = True
            If Not (IsNothing(K)) AndAlso K.Taetigkeit = "" And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then

                P = New Panel
                P.CssClass = "cformRow"

                Dim L As New Label
                L.CssClass = "clabel"
                L.ID = "Lan__Taetigkeit_" & Index
                L.Text = "Tätigkeit"
                P.Controls.Add(L)

                Dim LInner As New Label
                LInner.CssClass = "ctextfield"
                Dim TB As New TextBox
                TB.ID = "Kriterium:Taetigkeit:" & Index
                TB.CssClass = "ctextbreit"
                TB.MaxLength = 250
                LInner.Controls.Add(TB)
                If Not (IsNothing(K)) Then TB.Text = K.Taetigkeit
                P.Controls.Add(LInner)
                Resul.Controls.Add(P)


            End If

        End If

        If Resul.Controls.Count > 0 Then Return Resul

        Return Nothing

    End Function
    ''' <summary>
    ''' Returns the Zuname row alone, or Nothing; getKriteriumTemplateFae reuses it.
    ''' </summary>
    Private Function getKriteriumTemplateKlient(ByVal K As clsSuchKriteriumKlient, ByVal Index As Integer, ByVal LeereKriterienAnzeigen As Boolean) As Panel


        Dim InsertedSomething As Boolean = False
        Dim P As Panel = Nothing
        If Not (IsNothing(K)) Or LeereKriterienAnzeigen Then

            InsertedSomething = True
            If Not (IsNothing(K)) AndAlso K.Zuname = "" And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then

                P = New Panel
                P.CssClass = "cformRow"


                Dim LOuter As New Label
                LOuter.CssClass = "clabel"
                LOuter.ID = "Lan__Zuname_" & Index
                LOuter.Text = "Zuname"
                P.Controls.Add(LOuter)

                Dim LInner As New Label
                LInner.CssClass = "ctextfield"
                Dim TB As New TextBox
                TB.ID = "Kriterium:Zuname:" & Index
                TB.CssClass = "ctextbreit"
                TB.MaxLength = 250
                LInner.Controls.Add(TB)
                If Not (IsNothing(K)) Then TB.Text = K.Zuname
                P.Controls.Add(LInner)

            End If


        End If

        If Not (IsNothing(P)) Then Return P

        Return Nothing

    End Function
    Private Function getKriteriumTemplateFae(ByVal K As clsSuchKriteriumFaehigkeit, ByVal Index As Integer, ByVal LeereKriterienAnzeigen As Boolean) As Panel
        Dim Resul As New Panel
        Dim P As Panel
        Dim InsertedSomething As Boolean = False
        If Not (IsNothing(K)) Or LeereKriterienAnzeigen Then

            ' K is passed where a clsSuchKriteriumKlient is expected, so it must convert to that
            ' type; the Zuname row comes first, then Hauptdiagnose.
            P = getKriteriumTemplateKlient(K, Index, LeereKriterienAnzeigen)
            If Not (IsNothing(P)) Then Resul.Controls.Add(P)

            InsertedSomething = True
            If Not (IsNothing(K)) AndAlso K.Hauptdiagnose = "" And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then

                P = New Panel
                P.CssClass = "cformRow"

                Dim L As New Label
                L.CssClass = "clabel"
                L.ID = "Lan__Hauptdiagnose_" & Index
                L.Text = "Hauptdiagnose"
                P.Controls.Add(L)

                Dim LInner As New Label
                LInner.CssClass = "ctextfield"
                Dim TB As New TextBox
                TB.ID = "Kriterium:Hauptdiagnose:" & Index
                TB.CssClass = "ctextbreit"
                TB.MaxLength = 250
                LInner.Controls.Add(TB)
                If Not (IsNothing(K)) Then TB.Text = K.Hauptdiagnose
                P.Controls.Add(LInner)
                Resul.Controls.Add(P)


            End If

        End If

        If Resul.Controls.Count > 0 Then Return Resul

        Return Nothing
    End Function
    ''' <summary>
    ''' Draws two independent rows, LAnzeige and RAnzeige. Each hides on its own, so a criterion may
    ''' show only the second.
    ''' </summary>
    Private Function getKriteriumTemplateVer(ByVal K As clsSuchKriteriumVergleich, ByVal Index As Integer, ByVal LeereKriterienAnzeigen As Boolean) As Panel
        Dim Resul As New Panel
        Dim P As Panel
        Dim InsertedSomething As Boolean = False
        If Not (IsNothing(K)) Or LeereKriterienAnzeigen Then

            InsertedSomething = True
            If Not (IsNothing(K)) AndAlso K.LAnzeige = "" And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then

                P = New Panel
                P.CssClass = "cformRow"

                Dim L As New Label
                L.CssClass = "clabel"
                L.ID = "Lan__Name1_" & Index
                L.Text = "Tätigkeit/Name (1)"
                P.Controls.Add(L)

                Dim LInner As New Label
                LInner.CssClass = "ctextfield"
                Dim TB As New TextBox
                TB.ID = "Kriterium:LAnzeige:" & Index
                TB.CssClass = "ctextbreit"
                TB.MaxLength = 250
                LInner.Controls.Add(TB)
                If Not (IsNothing(K)) Then TB.Text = K.LAnzeige
                P.Controls.Add(LInner)
                Resul.Controls.Add(P)


            End If

            InsertedSomething = True
            If Not (IsNothing(K)) AndAlso K.RAnzeige = "" And Not (LeereKriterienAnzeigen) Then InsertedSomething = False
            If InsertedSomething Then

                P = New Panel
                P.CssClass = "cformRow"

                Dim L As New Label
                L.CssClass = "clabel"
                L.ID = "Lan__Name2_" & Index
                L.Text = "Tätigkeit/Name (2)"
                P.Controls.Add(L)

                Dim LInner As New Label
                LInner.CssClass = "ctextfield"
                Dim TB As New TextBox
                TB.ID = "Kriterium:RAnzeige:" & Index
                TB.CssClass = "ctextbreit"
                TB.MaxLength = 250
                LInner.Controls.Add(TB)
                If Not (IsNothing(K)) Then TB.Text = K.RAnzeige
                P.Controls.Add(LInner)
                Resul.Controls.Add(P)


            End If

        End If

        If Resul.Controls.Count > 0 Then Return Resul

        Return Nothing
    End Function
    ''' <summary>
    ''' Writes the posted values back in two phases. First, every existing criterion i is
    ''' overwritten field by field from the IDs ending in ":i". Then the -1 block becomes a new
    ''' criterion if it holds any value. Fields the view did not draw are missing from Params, so
    ''' their properties get Nothing or the default Date. The collection must come from the view
    ''' built for this same S, with the same count and order.
    ''' </summary>
    Public Sub kriterienEingabeBearbeiten(ByVal S As clsSuche, ByVal Params As Specialized.NameValueCollection)
        Dim K As clsSuchKriterium
        Dim HasSomeCriteria As Boolean = False

        ' S.Count is read once when the loop starts, and the new criterion is added only
        ' afterwards, so it is never processed as a numbered one in this call. On the next render
        ' it gets the index equal to the old count.
        For i = 0 To S.Count - 1

            K = S(i)

            Dim BaseFieldName As String = "Kriterium:Operator:" & CStr(i)
            ' A radio group is posted only when one of its buttons is checked. Criteria drawn
            ' without und/oder buttons, which always includes index 0, therefore end up with
            ' loNoOperator.
            If Params(BaseFieldName) <> "" Then
                K.Operator.Operator = CInt(Params(BaseFieldName).Split(":".ToCharArray)(1))
            Else
                K.Operator.Operator = LogOperatop.loNoOperator
            End If


            BaseFieldName = "Kriterium:Nicht:" & CStr(i)
            ' An unchecked or undrawn checkbox posts nothing, so the converter receives Nothing in
            ' those cases.
            K.Operator.Negation = clsConverter.getBooleanFromCheckBoxZustand(Params(BaseFieldName))

            ' getDate throws on an unreadable date, and the exception leaves this method. Criteria
            ' before i keep their new values, this one is left half updated, and no new criterion
            ' is added.
            K.ErstelltAmVon = getDate(Params, "Von", i)
            K.ErstelltAmBis = getDate(Params, "Bis", i)
            K.Stand = getDate(Params, "Stand", i)

            BaseFieldName = "Kriterium:FreiText:" & CStr(i)
            K.FreiText = Params(BaseFieldName)
            BaseFieldName = "Kriterium:InBemerkungen:" & CStr(i)
            K.InBemerkungen = clsConverter.getBooleanFromCheckBoxZustand(Params(BaseFieldName))

            ' Each cast assumes K's runtime type matches S.Typ. The fields read per type must
            ' match the rows its builder draws, or posted values are missed.
            Select Case S.Typ
                Case SuchTyp.stFirma
                    Dim tmp As clsSuchKriteriumFirma = K
                    BaseFieldName = "Kriterium:Firma:" & CStr(i)
                    tmp.Firma = Params(BaseFieldName)

                Case SuchTyp.stAnforderung
                    ' Firma and Tätigkeit are both read, matching the two rows of
                    ' getKriteriumTemplateAnf.
                    Dim tmp As clsSuchKriteriumAnforderung = K

                    BaseFieldName = "Kriterium:Firma:" & CStr(i)
                    tmp.Firma = Params(BaseFieldName)

                    BaseFieldName = "Kriterium:Taetigkeit:" & CStr(i)
                    tmp.Taetigkeit = Params(BaseFieldName)

                Case SuchTyp.stBeispielProfile
                    ' Only Tätigkeit is read; Firma keeps whatever the criterion already held.
                    Dim tmp As clsSuchKriteriumAnforderung = K

                    BaseFieldName = "Kriterium:Taetigkeit:" & CStr(i)
                    tmp.Taetigkeit = Params(BaseFieldName)

                Case SuchTyp.stKlient
                    Dim tmp As clsSuchKriteriumKlient = K

                    BaseFieldName = "Kriterium:Zuname:" & CStr(i)
                    tmp.Zuname = Params(BaseFieldName)

                Case SuchTyp.stFaehigkeit
                    ' Zuname and Hauptdiagnose are both read, matching the two rows of
                    ' getKriteriumTemplateFae.
                    Dim tmp As clsSuchKriteriumFaehigkeit = K

                    BaseFieldName = "Kriterium:Zuname:" & CStr(i)
                    tmp.Zuname = Params(BaseFieldName)

                    BaseFieldName = "Kriterium:Hauptdiagnose:" & CStr(i)
                    tmp.Hauptdiagnose = Params(BaseFieldName)

                Case SuchTyp.stVergleich
                    Dim tmp As clsSuchKriteriumVergleich = K

                    BaseFieldName = "Kriterium:LAnzeige:" & CStr(i)
                    tmp.LAnzeige = Params(BaseFieldName)

                    BaseFieldName = "Kriterium:RAnzeige:" & CStr(i)
                    tmp.RAnzeige = Params(BaseFieldName)

            End Select
        Next
        ' The blank block is read into a fresh criterion of the search type. HasSomeCriteria
        ' becomes True only for a non-empty text field or a set date. Since <> "" is False for
        ' Nothing, blank or undrawn boxes don't count.
        Select Case S.Typ
            Case SuchTyp.stFirma
                K = New clsSuchKriteriumFirma
                Dim tmp As clsSuchKriteriumFirma = K

                Dim BaseFieldName = "Kriterium:Firma:-1"
                tmp.Firma = Params(BaseFieldName)

                If (tmp.Firma <> "") Then HasSomeCriteria = True
            Case SuchTyp.stAnforderung
                K = New clsSuchKriteriumAnforderung
                Dim tmp As clsSuchKriteriumAnforderung = K

                Dim BaseFieldName = "Kriterium:Firma:-1"
                tmp.Firma = Params(BaseFieldName)
                If (tmp.Firma <> "") Then HasSomeCriteria = True
                BaseFieldName = "Kriterium:Taetigkeit:-1"
                tmp.Taetigkeit = Params(BaseFieldName)

                If (tmp.Taetigkeit <> "") Then HasSomeCriteria = True
            Case SuchTyp.stBeispielProfile
                K = New clsSuchKriteriumAnforderung
                ' No Firma field is drawn for example profiles; leeren gives it "" for WhereClause.
                K.leeren()
                Dim tmp As clsSuchKriteriumAnforderung = K

                Dim BaseFieldName = "Kriterium:Taetigkeit:-1"
                tmp.Taetigkeit = Params(BaseFieldName)

                If (tmp.Taetigkeit <> "") Then HasSomeCriteria = True
            Case SuchTyp.stKlient
                K = New clsSuchKriteriumKlient
                Dim tmp As clsSuchKriteriumKlient = K

                Dim BaseFieldName = "Kriterium:Zuname:-1"
                tmp.Zuname = Params(BaseFieldName)

                If (tmp.Zuname <> "") Then HasSomeCriteria = True
            Case SuchTyp.stFaehigkeit
                K = New clsSuchKriteriumFaehigkeit
                Dim tmp As clsSuchKriteriumFaehigkeit = K

                Dim BaseFieldName = "Kriterium:Zuname:-1"
                tmp.Zuname = Params(BaseFieldName)

                If (tmp.Zuname <> "") Then HasSomeCriteria = True
                BaseFieldName = "Kriterium:Hauptdiagnose:-1"
                tmp.Hauptdiagnose = Params(BaseFieldName)

                If (tmp.Hauptdiagnose <> "") Then HasSomeCriteria = True
            Case SuchTyp.stVergleich
                K = New clsSuchKriteriumVergleich
                Dim tmp As clsSuchKriteriumVergleich = K

                Dim BaseFieldName = "Kriterium:LAnzeige:-1"
                tmp.LAnzeige = Params(BaseFieldName)

                If (tmp.LAnzeige <> "") Then HasSomeCriteria = True
                BaseFieldName = "Kriterium:RAnzeige:-1"
                tmp.RAnzeige = Params(BaseFieldName)

                If (tmp.RAnzeige <> "") Then HasSomeCriteria = True
        End Select

        Dim inField = "Kriterium:Operator:-1"
        ' Unlike the loop, a missing operator value leaves the new object's own default in place
        ' instead of setting loNoOperator. The -1 block has und/oder buttons only when the block
        ' before it was drawn, and und is preselected there.
        If Params(inField) <> "" Then K.Operator.Operator = CInt(Params(inField).Split(":".ToCharArray)(1))

        inField = "Kriterium:Nicht:-1"
        ' Negation, and InBemerkungen below, are stored but never set HasSomeCriteria. A new block
        ' with only those boxes ticked is therefore dropped.
        K.Operator.Negation = clsConverter.getBooleanFromCheckBoxZustand(Params(inField))

        K.ErstelltAmVon = getDate(Params, "Von", -1)
        ' Year > 1 is the test for a set date, as getDate yields year 1 when all three boxes are
        ' empty.
        If (K.ErstelltAmVon.Year > 1) Then HasSomeCriteria = True
        K.ErstelltAmBis = getDate(Params, "Bis", -1)
        If (K.ErstelltAmBis.Year > 1) Then HasSomeCriteria = True
        K.Stand = getDate(Params, "Stand", -1)
        If (K.Stand.Year > 1) Then HasSomeCriteria = True
        K.FreiText = Params("Kriterium:FreiText:-1")
        If (K.FreiText <> "") Then HasSomeCriteria = True
        K.InBemerkungen = clsConverter.getBooleanFromCheckBoxZustand(Params("Kriterium:InBemerkungen:-1"))


        ' S grows only here. When the -1 block holds no value, the fresh K is discarded.
        If (HasSomeCriteria) Then S.addKriterium(K)

    End Sub
    ''' <summary>
    ''' Returns the default Date (year 1) when day, month and year are all empty, which is why
    ''' callers test Year &gt; 1 for "set". Any other input goes to clsConverter.toDate, and every
    ''' failure becomes clsMeltenorException("FMFehlerDatum").
    ''' </summary>
    Private Function getDate(ByVal Params As Specialized.NameValueCollection, ByVal Postfix As String, ByVal Index As Integer) As Date

        ' Concatenation turns missing values into "", so a date counts as empty only when all
        ' three boxes are empty or absent. A partial entry, such as a lone year, still goes to
        ' clsConverter.toDate.
        If (Params("Kriterium:Tag" & Postfix & ":" & CStr(Index)) & Params("Kriterium:Monat" & Postfix & ":" & CStr(Index)) & Params("Kriterium:Jahr" & Postfix & ":" & CStr(Index)) <> "") Then
            Try
                getDate = clsConverter.toDate(Params("Kriterium:Tag" & Postfix & ":" & CStr(Index)), Params("Kriterium:Monat" & Postfix & ":" & CStr(Index)), Params("Kriterium:Jahr" & Postfix & ":" & CStr(Index)))
            Catch
                ' Any failure from toDate, whatever its kind, is replaced by this one exception,
                ' so the original exception and its detail are not passed on to callers.
                Throw New clsMeltenorException("FMFehlerDatum")
            End Try
        End If

    End Function
End Class
End Namespace
