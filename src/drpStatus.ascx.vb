''' <summary>
''' Status of a client, values 1 to 6 with the texts drpStatusValue1 to drpStatusValue6.
''' </summary>
Public MustInherit Class drpStatus
    Inherits drpLokalisiert

    Protected Overrides ReadOnly Property Schluessel() As String
        Get
            Return "drpStatusValue"
        End Get
    End Property
End Class
