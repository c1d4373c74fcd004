''' <summary>
''' Two bit-flag sets: each member is a distinct power of two, so values combine with Or and are
''' tested with And, and flAll, Integer.MaxValue, sets all 31 low bits.
''' </summary>
Public Enum DbObjectFlags As Integer
    flSelect = 1
    flSelectLinks = 2
    flSelectRechts = 4
    flBemerkungAnzeigen = 8
    flGroupBemerkungAnzeigen = 16
    flBemerkungPVAnzeigen = 32
    flGroupBemerkungPVAnzeigen = 64
    flAusblenden = 128
    IsModified = 256
    IsNewModified = 512
    objIstAusVergleichGeladen = 1024
    objISTAusDBGeladen = 2048
    flAll = Integer.MaxValue
End Enum

Public Enum LBaseDBObjectFlags As Integer
    flSelectAll = 1
    flSelection = 2
    flMultiSelection = 4
    flError = 8
    flSingleSelection = 16
    flSelectAllLinks = 32
    flSelectAllRechts = 64
    flAll = Integer.MaxValue
End Enum
