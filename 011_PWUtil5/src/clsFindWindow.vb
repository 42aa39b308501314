' Finds the first window whose title matches a pattern by letting the system enumerate windows and
' testing each title in a callback. The pattern and case option are fixed at construction.
' FindWindowLike starts the enumeration, the callback stores the first matching handle in m_WndHdl
' and stops, and FindWindowLike then returns that field.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text

Public Class clsFindWindow

    '    Funktion mit API-Funktion EnumWindows
    '    Funktion ermittelt ID (Handle) des ersten Fensters, dessen Fenstertext dem Muster entspricht
    '    Muster für Fenstertexte können mehrere Strings verknüpft mit '*' enthalten
    '    siehe auch 
    '    http://www.codeproject.com/vb/net/EnumWindows1.asp

#Region "Declarations"

    Private m_Pattern As String = ""

    Private m_MatchCase As Boolean = True
    Private m_WndHdl As Integer = 0
    Private m_List As New List(Of String)

    Private Delegate Function EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer

    Private Declare Auto Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As EnumWindowsProc, _
         ByVal lParam As Integer) As Boolean

    <DllImport("user32.dll")> _
    Public Shared Function GetWindowText(ByVal hwnd As Integer, ByVal lpString As StringBuilder, ByVal cch As Integer) As Integer
    End Function

#End Region 'Declarations

    Public Sub New(ByVal pattern As String, Optional ByVal matchcase As Boolean = True)
        m_Pattern = pattern
        m_MatchCase = matchcase
    End Sub

    ''' <summary>
    ''' Returns 1 to keep enumerating or 0 to stop at the first match. Windows whose title length is
    ''' 0 are skipped, and at most 1999 characters of a title are read.
    ''' </summary>
    Private Function EnumWindows_Callback(ByVal hwnd As Integer, ByVal lParam As Integer) As Integer
        Dim length As Integer
        Dim sTitle As String
        Dim bContinue As Integer
        Dim sb As New StringBuilder(2001)

        bContinue = 1
        length = GetWindowText(hwnd, sb, 2000)

        If length > 0 Then
            sTitle = sb.ToString
            ' Only the title is upper-cased, so with matchcase False the pattern must itself be
            ' upper case to match, e.g. "*EDITOR*".
            If Not m_MatchCase Then
                sTitle = UCase(sTitle)
            End If
            If sTitle Like m_Pattern Then
                m_WndHdl = hwnd
                bContinue = 0
            End If
        End If

        Return bContinue
    End Function

    Public Function FindWindowLike() As Integer

        ' Runs synchronously; the result stays 0 unless some title has matched on this instance.
        EnumWindows(AddressOf EnumWindows_Callback, 0)
        Return m_WndHdl

    End Function

End Class
