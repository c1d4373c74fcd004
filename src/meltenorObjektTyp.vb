Public Enum meltenorObjektTyp As Integer

    ''' <summary>
    ''' Explicit values keep each type's number fixed. meltenorOTUnbekannt, 0, is the value of an unset
    ''' variable.
    ''' </summary>
    meltenorOTUnbekannt = 0
    meltenorOTFirma = 1
    meltenorOTKlient = 2
    meltenorOTAnforderung = 3
    meltenorOTFaehigkeit = 4
    meltenorOTVergleich = 5
    meltenorOTMerkmal = 6
    meltenorOTBeispielprofil = 7
    meltenorOTKombination = 8
    meltenorOTBeispielprofilVorschlag = 9

End Enum
