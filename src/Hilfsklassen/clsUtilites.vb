Imports System.Security.Cryptography
Imports System.Text
Imports System.Web.UI
Imports nornetia.Datenbank.clsDatenbank
Imports nornetia.Datenbank.clsBenutzer
Imports nornetia.Sessions.clsApplicationMan

Namespace Hilfsklassen

''' <summary>
''' Shared helpers for page names, sort and comparison images, and string handling.
''' </summary>
Public Class clsUtilites

    Public Shared Function getRemouteServerName(ByVal Seite As Page) As String
        Dim splitter As Char() = "/".ToCharArray
        Dim S As String

        S = Seite.Request.ServerVariables("HTTP_REFERER")
        If S = "" Then Return ""

        Return S.Split(splitter)(2)
    End Function

    ''' <summary>
    ''' Keeps the last path segment and drops the query and the fragment. For example,
    ''' "/app/sub/page.aspx?id=3" gives "page.aspx?id=3", then "page.aspx". "/app/page.aspx#top"
    ''' loses "#top" in the last split.
    ''' </summary>
    Public Shared Function extractSeiteName(ByVal ScriptName As String) As String
        Dim splitter As Char() = "/".ToCharArray
        Dim splitter2 As Char() = "?".ToCharArray

        Dim aspx As String
        Dim T() As String

        If ScriptName = "" Then Return ""

        T = ScriptName.Split(splitter)
        aspx = T(T.GetUpperBound(0))

        T = aspx.Split(splitter2)
        aspx = T(T.GetLowerBound(0))

        Return aspx.Split("#".ToCharArray)(0)
    End Function

    ''' <summary>
    ''' Keeps the whole path and drops only the query, so "/app/page.aspx?id=3" gives
    ''' "/app/page.aspx".
    ''' </summary>
    Public Shared Function extractFullSeiteName(ByVal ScriptName As String) As String
        Dim splitter2 As Char() = "?".ToCharArray

        Dim aspx As String

        If ScriptName = "" Then Return ""

        aspx = ScriptName.Split(splitter2)(0)
        Return aspx
    End Function


    ''' <summary>
    ''' validateMe hashes this name to name the page's hidden field, so pages with the same file
    ''' name share that field name.
    ''' </summary>
    Public Shared Function getSeiteName(ByVal Seite As Page) As String
        Return extractSeiteName(Seite.Request.ServerVariables("SCRIPT_NAME"))
    End Function

    Public Shared Function getSeiteName(ByVal Seite As UserControl) As String
        Return extractSeiteName(Seite.Request.ServerVariables("SCRIPT_NAME"))
    End Function


    Public Shared Function getFullSeiteName(ByVal Seite As Page) As String
        Return extractFullSeiteName(Seite.Request.ServerVariables("SCRIPT_NAME"))
    End Function

    ''' <summary>
    ''' Compares case-insensitively. For Feld "name": Sortierung "Name" yields the ascending image,
    ''' and "name desc" has its first space at index 4, the length of "NAME", so it yields the
    ''' descending image. "namex" starts with the field but has no space there, so it yields "".
    ''' </summary>
    Public Shared Function getSortBild(ByVal Sortierung As String, ByVal Feld As String) As String

        Sortierung = Sortierung.ToUpper
        Feld = Feld.ToUpper

        If Sortierung.StartsWith(Feld) Then
            If Feld.CompareTo(Sortierung) = 0 Then
                Return "&nbsp;<img src='../../bilder/sortAsc.gif' border='0' alt='asc'>"
            ElseIf Sortierung.IndexOf(" "c) = Feld.Length Then
                Return "&nbsp;<img src='../../bilder/sortDesc.gif' border='0' alt='desc'>"
            End If
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Maps a comparison type to a small image whose tooltip comes from the resource manager; any
    ''' other type yields "". The message is placed in the title attribute exactly as returned.
    ''' </summary>
    Public Shared Function getVergleichProfilBild(ByVal Typ As nornetia.Profile.clsVergleich.pvTyp, ByVal rm As clsResourceManager) As String
        Select Case Typ
            Case Profile.clsVergleich.pvTyp.pvtA_AAmax
                Return ("<img src='../../bilder/A_AAmax.gif' border='0' alt='A-AA max' title=' " & rm.getMeldung("MA_AAmax", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtA_AAmin
                Return ("<img src='../../bilder/A_AAmin.gif' border='0' alt='A-AA min' title=' " & rm.getMeldung("MA_AAmin", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtA_FFmin
                Return ("<img src='../../bilder/A_FFmin.gif' border='0' alt='A-FF min' title=' " & rm.getMeldung("MA_FFmin", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtAA_Fmin
                Return ("<img src='../../bilder/AA_Fmin.gif' border='0' alt='AA-F min' title=' " & rm.getMeldung("MAA_Fmin", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtF_FFmax
                Return ("<img src='../../bilder/F_FFmax.gif' border='0' alt='F-FF max' title=' " & rm.getMeldung("MF_FFmax", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtF_FFmin
                Return ("<img src='../../bilder/F_FFmin.gif' border='0' alt='F-FF min' title=' " & rm.getMeldung("MF_FFmin", True, Nothing) & "'>")
            Case Else : Return ""
        End Select
    End Function


    ''' <summary>
    ''' Same mapping as above, using the large image files.
    ''' </summary>
    Public Shared Function getVergleichProfilBildGross(ByVal Typ As nornetia.Profile.clsVergleich.pvTyp, ByVal rm As clsResourceManager) As String
        Select Case Typ
            Case Profile.clsVergleich.pvTyp.pvtA_AAmax
                Return ("<img src='../../bilder/A_AAmax-gross.gif' border='0' alt='A-AA max' title=' " & rm.getMeldung("MA_AAmax", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtA_AAmin
                Return ("<img src='../../bilder/A_AAmin-gross.gif' border='0' alt='A-AA min' title=' " & rm.getMeldung("MA_AAmin", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtA_FFmin
                Return ("<img src='../../bilder/A_FF-gross.gif' border='0' alt='A-FF min' title=' " & rm.getMeldung("MA_FFmin", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtAA_Fmin
                Return ("<img src='../../bilder/AA_F-gross.gif' border='0' alt='AA-F min' title=' " & rm.getMeldung("MAA_Fmin", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtF_FFmax
                Return ("<img src='../../bilder/F_FFmax-gross.gif' border='0' alt='F-FF max' title=' " & rm.getMeldung("MF_FFmax", True, Nothing) & "'>")
            Case Profile.clsVergleich.pvTyp.pvtF_FFmin
                Return ("<img src='../../bilder/F_FFmin-gross.gif' border='0' alt='F-FF min' title=' " & rm.getMeldung("MF_FFmin", True, Nothing) & "'>")
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Compares trimmed, lower-cased strings, so " Abc" and "abc " are equal. Nothing is left as it
    ''' is, and VB string equality treats Nothing and "" as equal.
    ''' </summary>
    Public Shared Function compStrLCase(ByVal s1 As String, ByVal s2 As String) As Boolean
        Dim t1 As String = s1
        Dim t2 As String = s2

        If s1 <> "" Then
            t1 = s1.ToLower.Trim
        End If
        If s2 <> "" Then
            t2 = s2.ToLower.Trim
        End If

        Return t1 = t2
    End Function


    ''' <summary>
    ''' Removes only one trailing occurrence, so "a,," with "," gives "a,".
    ''' </summary>
    Public Shared Function endZeichenEntf(ByVal aStr As String, ByVal aZeichen As String) As String
        If aStr.EndsWith(aZeichen) Then
            Return aStr.Substring(0, aStr.Length - aZeichen.Length)
        End If

        Return aStr
    End Function

End Class

' Objekte tauschen anstelle Passwörter
Public Class clsVerschluesselteString
    ''' <summary>
    ''' _Hash is derived from _Wert and _ZusatzSchluessel by their setters. Assigning Hash directly
    ''' stores a given hash without recomputing it, and gleich then compares against that hash.
    ''' </summary>
    Private _Hash As String
    Private _Wert As String
    Private _ZusatzSchluessel As String

    Public Property Hash() As String
        Get
            Return _Hash
        End Get
        Set(ByVal Value As String)
            _Hash = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the value always refreshes Hash.
    ''' </summary>
    Public Property Wert() As String
        Get
            Return _Wert
        End Get
        Set(ByVal Value As String)
            _Wert = Value
            Hash = verschluesseln(_Wert)
        End Set
    End Property

    ''' <summary>
    ''' Recomputes the hash of the current value with the new key, so the value and the key may be
    ''' set in either order.
    ''' </summary>
    Public Property ZusatzSchluessel() As String
        Get
            Return _ZusatzSchluessel
        End Get
        Set(ByVal Value As String)
            _ZusatzSchluessel = Value
            Hash = verschluesseln(_Wert)
        End Set
    End Property

    ''' <summary>
    ''' Hashes s with the current extra key and compares the result to the stored hash, so a
    ''' candidate can be checked without keeping the plain value.
    ''' </summary>
    Public Function gleich(ByVal s As String) As Boolean
        Return (Hash = verschluesseln(s))
    End Function

    ''' <summary>
    ''' Joins the value, a fixed string and the extra key, encodes them as UTF-16 and takes the MD5
    ''' digest. BitConverter writes the 16 bytes as "XX-XX-…", and removing the dashes leaves 32
    ''' uppercase hex characters, which Left keeps whole.
    ''' </summary>
    Private Function verschluesseln(ByVal aStr As String) As String
        ' Unicode Wert in der Basis
        Dim st As String = aStr & "4711" & _ZusatzSchluessel
        Dim by As Byte() = New UnicodeEncoding().GetBytes(st)
        Dim bys As Byte() = New MD5CryptoServiceProvider().ComputeHash(by)
        Dim S As String = BitConverter.ToString(bys)
        S = Left(S.Replace("-", ""), 32)
        Return S
    End Function

    ''' <summary>
    ''' Assigning through Wert means every instance has a computed hash from construction on. The
    ''' extra key is still Nothing at this point and concatenates as empty.
    ''' </summary>
    Public Sub New(ByVal aWert As String)
        Wert = aWert
    End Sub

    Public Sub New()
        Me.New("")
    End Sub
End Class

End Namespace
