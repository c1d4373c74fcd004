''' <summary>
''' Required qualification of a requirement profile, texts drpNotwendigeQualifikationenValue &amp; value.
''' </summary>
Public MustInherit Class drpNotwendigeQualifikationen
    Inherits drpLokalisiert

    Protected Overrides ReadOnly Property Schluessel() As String
        Get
            Return "drpNotwendigeQualifikationenValue"
        End Get
    End Property
End Class
