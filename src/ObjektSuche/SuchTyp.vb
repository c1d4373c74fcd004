' Kinds of object search, numbered from zero in declaration order.
Namespace ObjektSuche
''' <summary>
''' Suchart
''' </summary>
''' <remarks></remarks>
Public Enum SuchTyp As Integer
    stFirma
    stAnforderung
    stBeispielProfile
    stKlient
    stFaehigkeit
    stVergleich
End Enum
End Namespace
