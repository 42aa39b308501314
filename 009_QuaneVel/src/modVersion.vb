' LoadVersion finds the version file from an explicit folder or from the system information path,
' reads the whole file, and cuts each tagged field out of the text with NextString. The parsed
' fields are joined in a fixed order behind a seed string and a constant suffix, and the CRC32 of
' the result is compared with the stored checksum field. A mismatch clears only the main-screen
' company text. The result then goes into the two private module fields, which answer every later
' call.
Imports PWUtil5

Namespace QuaneVel
''' <summary>
''' Reads QUANEVEL.VER once per process and caches the result, so later calls return the cached
''' copy.
''' </summary>
Public Module modVersion

''' <summary>
''' In the file, each field is written as delimiter, tag letter, delimiter, value, delimiter; for
''' example, $#$#B$#$#abc$#$# carries abc under tag B.
''' </summary>
Private Const CVER_DELIMTER = "$#$#"
Private Const CVER_ID_COMPANY = "A"
''' <summary>
''' Tag B fills the typ member and tag F fills version, so the tag names do not line up with the
''' structure members.
''' </summary>
Private Const CVER_ID_VERSION = "B"
Private Const CVER_ID_PROGRAMVERSION = "F"
Private Const CVER_ID_CONTACT = "C"
Private Const CVER_ID_PATCH = "D"
Private Const CVER_ID_COMPANYMAINSCREEN = "G"
Private Const CVER_ID_HTMLHELPTEXT = "H"
Private Const CVER_ID_HTMLHELPLINK = "I"
Private Const CVER_ID_CHECKSUM = "Z"
Private Const CVER_ID_COLORMODE = "J"
Private Const CVER_ID_STARTWIDGETTEMPLATE = "K"
Private Const CVER_ID_PROJECTTREESORTORDER = "L"

Private Const CVER_FILE = "QUANEVEL.VER"



''' <summary>
''' Cache that is filled and flagged only after the file was found and parsed; until then, every
''' call tries the file again.
''' </summary>
Private m_PWVer As QuaneVelVersion
Private m_PWVerInitialized As Boolean = False

''' <summary>
''' Text members hold the raw tagged values, and the three Long members come from Val, so an empty
''' or non-numeric value becomes 0.
''' </summary>
Public Structure QuaneVelVersion
    Dim typ As String
    Dim version As String
    Dim patch As String
    Dim company As String
    Dim contact As String
    Dim companymainscreen As String
    Dim htmlhelptext As String
    Dim htmlhelplink As String
    Dim ColorMode As Long ' 1:Dark, 2:Bright
    Dim StartWidgetTemplateMode As Long ' 0:Off, 1:On
    Dim ProjectTreeSortOrder As Long ' ENGINEERING TOOL: 1=Hierarchically; 0=ActiveProject_first
End Structure


''' <summary>
''' Path must end with a directory separator, because the file name is appended to it directly.
''' Returns False and leaves PWVer untouched when no folder is known or the file is missing.
''' </summary>
Public Function LoadVersion(ByRef PWVer As QuaneVelVersion, Optional ByVal Path As String = "") As Boolean
    Dim fName As String
    Dim str As String
    Dim tmp As String
    Dim tmpver As String = "PWMAGIC"
    Dim nCrcValue As Integer
    Dim sCrcValue As String

    Dim hFile As Short
    Dim s As String

    LoadVersion = False

    ' Once the cache is filled, Path is ignored, so a later call with another folder still gets
    ' the first result.
    If m_PWVerInitialized Then
        PWVer = m_PWVer
        LoadVersion = True
    Else
        fName = ""
        ' An explicit Path takes precedence; otherwise the system information path is used, and if
        ' that object is Nothing, fName stays empty and the function returns False.
        If Path <> "" Then fName = Path & CVER_FILE Else If Not (QuaneVelSystemInformation Is Nothing) Then fName = QuaneVelSystemInformation.Path & CVER_FILE

        If fName <> "" Then
            If clsFile.FileExist(fName) Then

                str = ""

                PWVer.typ = ""
                PWVer.version = ""
                PWVer.patch = ""
                PWVer.company = ""
                PWVer.contact = ""
                PWVer.companymainscreen = ""
                PWVer.ColorMode = 0
                PWVer.StartWidgetTemplateMode = 0
                PWVer.ProjectTreeSortOrder = 0

                ' Lines are rejoined with vbCrLf, so str ends with a line break and a value can
                ' contain line breaks.
                hFile = FreeFile()
                FileOpen(hFile, fName, OpenMode.Input)
                Do Until EOF(hFile)
                    s = LineInput(hFile)
                    str = str & s & vbCrLf
                Loop
                FileClose(hFile)
                ' As used here, each field takes two steps on a copy of str: the first NextString
                ' call drops everything through the tagged marker, and the second returns the text
                ' up to the next delimiter.
                PWVer.typ = str
                NextString(PWVer.typ, CVER_DELIMTER & CVER_ID_VERSION & CVER_DELIMTER)
                PWVer.typ = NextString(PWVer.typ, CVER_DELIMTER)
                ' tmpver grows in a fixed order after PWMAGIC (tags B, A, C, F, D, G, H, I, J, K,
                ' L). Reordering or adding a field changes the value that every stored checksum
                ' must match.
                tmpver &= PWVer.typ
                PWVer.company = str
                NextString(PWVer.company, CVER_DELIMTER & CVER_ID_COMPANY & CVER_DELIMTER)
                PWVer.company = NextString(PWVer.company, CVER_DELIMTER)
                tmpver &= PWVer.company
                PWVer.contact = str
                NextString(PWVer.contact, CVER_DELIMTER & CVER_ID_CONTACT & CVER_DELIMTER)
                PWVer.contact = NextString(PWVer.contact, CVER_DELIMTER)
                tmpver &= PWVer.contact
                PWVer.version = str
                NextString(PWVer.version, CVER_DELIMTER & CVER_ID_PROGRAMVERSION & CVER_DELIMTER)
                PWVer.version = NextString(PWVer.version, CVER_DELIMTER)
                tmpver &= PWVer.version
                PWVer.patch = str
                NextString(PWVer.patch, CVER_DELIMTER & CVER_ID_PATCH & CVER_DELIMTER)
                PWVer.patch = NextString(PWVer.patch, CVER_DELIMTER)
                tmpver &= PWVer.patch

                PWVer.companymainscreen = str
                NextString(PWVer.companymainscreen, CVER_DELIMTER & CVER_ID_COMPANYMAINSCREEN & CVER_DELIMTER)
                PWVer.companymainscreen = NextString(PWVer.companymainscreen, CVER_DELIMTER)
                tmpver &= PWVer.companymainscreen

                tmp = str
                NextString(tmp, CVER_DELIMTER & CVER_ID_HTMLHELPTEXT & CVER_DELIMTER)
                PWVer.htmlhelptext = NextString(tmp, CVER_DELIMTER)
                tmpver += PWVer.htmlhelptext
                tmp = str
                NextString(tmp, CVER_DELIMTER & CVER_ID_HTMLHELPLINK & CVER_DELIMTER)
                PWVer.htmlhelplink = NextString(tmp, CVER_DELIMTER)
                tmpver += PWVer.htmlhelplink


                tmp = str
                NextString(tmp, CVER_DELIMTER & CVER_ID_COLORMODE & CVER_DELIMTER)
                PWVer.ColorMode = Val(NextString(tmp, CVER_DELIMTER))
                ' Numbers enter the checksum in their ToString form, so a stored 01 is hashed as
                ' 1.
                tmpver &= PWVer.ColorMode.ToString

                tmp = str
                NextString(tmp, CVER_DELIMTER & CVER_ID_STARTWIDGETTEMPLATE & CVER_DELIMTER)
                PWVer.StartWidgetTemplateMode = Val(NextString(tmp, CVER_DELIMTER))
                tmpver &= PWVer.StartWidgetTemplateMode.ToString

                tmp = str
                NextString(tmp, CVER_DELIMTER & CVER_ID_PROJECTTREESORTORDER & CVER_DELIMTER)
                PWVer.ProjectTreeSortOrder = Val(NextString(tmp, CVER_DELIMTER))
                tmpver &= PWVer.ProjectTreeSortOrder.ToString

                tmp = str
                NextString(tmp, CVER_DELIMTER & CVER_ID_CHECKSUM & CVER_DELIMTER)
                sCrcValue = NextString(tmp, CVER_DELIMTER)
                ' The checksum is read as hexadecimal through the &H prefix, and any conversion
                ' failure gives 0.
                Try
                    nCrcValue = Val("&H" & sCrcValue)
                Catch ex As Exception
                    nCrcValue = 0
                End Try


                tmpver = tmpver & "1.4.W.P"

                ' On a mismatch, only companymainscreen is cleared; every other field keeps its
                ' parsed value, and the function still returns True.
                If nCrcValue <> GetCrc32(tmpver, -1) Then
                    PWVer.companymainscreen = ""
                End If

                ' cache version info
                m_PWVer = PWVer
                m_PWVerInitialized = True

                LoadVersion = True
            End If
        End If
    End If
End Function
End Module
End Namespace
