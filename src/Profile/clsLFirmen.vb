' Typed list of companies keyed by FIID. It adds a DataTable projection for display, an
' exact-match search by FirmaAbteilung, and removal of the entry whose ID is 0.
Namespace Profile
    Public Class clsLFirmen
        Inherits clsLProfileBesitzer


#Region "öffentliche Funktionen und Prozeduren"

        Public Overloads Sub add(ByRef F As clsFirma)
            MyBase.Add(F.FIID, F)
        End Sub

        Public Overloads Sub add(ByVal key As Integer, ByRef F As clsFirma)
            MyBase.Add(key, F)
        End Sub

        Default Overloads ReadOnly Property item(ByVal key As Integer) As clsFirma
            Get
                Return CType(MyBase.Item(key), clsFirma)
            End Get
        End Property

        Overloads Function GetByIndex(ByVal index As Integer) As clsFirma
            Return CType(MyBase.GetByIndex(index), clsFirma)
        End Function

        ''' <summary>
        ''' Rows are filled by column position, so the order of Columns.Add here must match the
        ''' .Item(0) to .Item(7) assignments below. The captions are the German display headings,
        ''' and FIID has an empty caption.
        ''' </summary>
        Public Function getDT() As DataTable
            Dim DT As New DataTable
            Dim DC As DataColumn
            DC = New DataColumn("FIID", GetType(Integer))
            DC.Caption = ""
            DT.Columns.Add(DC)
            DC = New DataColumn("Firma", GetType(String))
            DC.Caption = "Firma"
            DT.Columns.Add(DC)
            DC = New DataColumn("Ort", GetType(String))
            DC.Caption = "Ort"
            DT.Columns.Add(DC)
            DC = New DataColumn("Anforderungen", GetType(Integer))
            DC.Caption = "Profilen"
            DT.Columns.Add(DC)
            DC = New DataColumn("ErstelltVon", GetType(String))
            DC.Caption = "erstellt"
            DT.Columns.Add(DC)
            DC = New DataColumn("ErstelltAm", GetType(Date))
            DC.Caption = "am"
            DT.Columns.Add(DC)
            DC = New DataColumn("GeaendertVon", GetType(String))
            DC.Caption = "geaendert"
            DT.Columns.Add(DC)
            DC = New DataColumn("GeaendertAm", GetType(Date))
            DC.Caption = "am"
            DT.Columns.Add(DC)
            ' A date whose year is 1 is the Date default; it is skipped, so that cell stays DBNull
            ' instead of showing a date.
            For Each F As clsFirma In GetValueList()
                Dim DR As DataRow = DT.NewRow
                With DR
                    .Item(0) = F.FIID
                    .Item(1) = F.FirmaAbteilung
                    .Item(2) = F.Ort
                    .Item(3) = F.AnzAnforderungen
                    .Item(4) = F.ErstelltVon
                    If F.ErstelltAm.Year > 1 Then .Item(5) = F.ErstelltAm.ToShortDateString
                    .Item(6) = F.GeaendertVon
                    If F.GeaendertAm.Year > 1 Then .Item(7) = F.GeaendertAm.ToShortDateString
                End With
                DT.Rows.Add(DR)
            Next
            Return DT
        End Function

        ''' <summary>
        ''' Returns a new list, possibly empty, holding every company whose FirmaAbteilung equals
        ''' the argument under VB string comparison. Me is left unchanged.
        ''' </summary>
        Public Function suchen(ByVal firmaAbteilung As String) As clsLFirmen
            Dim F As clsFirma
            Dim F_neu As New clsLFirmen
            For Each F In Me.Values
                If F.FirmaAbteilung = firmaAbteilung Then
                    F_neu.add(F)
                End If
            Next
            Return F_neu
        End Function

        ''' <summary>
        ''' The match is remembered during the loop and removed afterwards, so Values is not
        ''' modified while it is being enumerated. If several entries have ID 0, only the last one
        ''' seen is removed.
        ''' </summary>
        Public Sub removeBeispielfirma()
            Dim F As clsFirma
            Dim F_delete As clsFirma = Nothing
            For Each F In Me.Values
                If F.ID = 0 Then F_delete = F
            Next
            If F_delete IsNot Nothing Then Remove(F_delete.FIID)
        End Sub

#End Region
    End Class
End Namespace
