Option Explicit On 
Option Strict On

Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Configuration.Install
Imports System.Data.OleDb
Imports System.Data.OracleClient


Namespace Hilfsklassen
''' <summary>
''' Für die Session
''' </summary>
''' <remarks></remarks>
Public Enum SessionFlags As Integer

    ''' <summary>
    ''' Ob Temporere Vergleiche benutzt werden
    ''' </summary>
    ''' <remarks></remarks>
    flTempVergleiche = 1

    ''' <summary>
    ''' Ob neue Bögen bereit sind
    ''' </summary>
    ''' <remarks></remarks>
    flBogenReload = 2

    ''' <summary>
    ''' Ob auf Fähigkeitskarten Vorschlagsmerkmale zewigt werden
    '''
    ''' </summary>
    ''' <remarks></remarks>
    flBeispielProfileVorschlagen = 4

    ''' <summary>
    ''' flAll is Integer.MaxValue, so every bit except the sign bit is set. It covers all flags
    ''' above and any added up to bit 30.
    ''' </summary>
    flAll = Integer.MaxValue
End Enum
End Namespace

Namespace ObjektSuche
''' <summary>
''' Members take 0, 1 and 2 in order, so loNoOperator is the value of an unset field.
''' </summary>
Public Enum LogOperatop
    loNoOperator
    loAnd
    loOr
End Enum
End Namespace
