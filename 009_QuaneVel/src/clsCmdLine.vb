' Parses a command-line string into named entries and drops argument combinations that are not
' allowed. The constructor splits the string into /NAME=value or -NAME=value tokens, rejoins
' quoted values containing spaces, and files a bare token as PROJECT. Validate is then called to
' remove conflicting arguments, showing an error for each, and callers read the result through
' GetCmdLineEntry. clsCmdLineEntry is the read-only name/value pair kept in the collection.
Option Strict On
Option Explicit On

Namespace QuaneVel
Public Class clsCmdLine
    Inherits PWUtil5.clsBase

    Private m_CmdCol As PWUtil5.clsCollection

    ''' <summary>
    ''' Replaces any entry of the same name; the exception from removing an absent name is
    ''' swallowed, and an empty value only removes, so passing "" deletes an argument.
    ''' </summary>
    Public Sub AddCmdLineEntry(ByVal name As String, ByVal value As String)

        'remove previous entry for this name
        Try
            Call m_CmdCol.Remove(name)
        Catch ex As Exception

        End Try

        'add entry
        If value <> "" Then
            Call m_CmdCol.Add(New clsCmdLineEntry(name, value), name)
        End If

    End Sub
    ''' <summary>
    ''' get a cmdline-entry
    ''' </summary>
    ''' <param name="Name">the name of the entry</param>
    ''' <returns>Nothing or the clsCmdLineEntry-item</returns>
    Public Function GetCmdLineEntry(ByVal Name As String) As clsCmdLineEntry

        Dim cls As clsCmdLineEntry = Nothing

        ' Every check in Validate treats a Nothing result as the argument being absent.
        If Not m_CmdCol Is Nothing Then
            cls = CType(m_CmdCol.Item(Name), clsCmdLineEntry)
        End If

        Return cls
    End Function
    ''' <summary>
    ''' check the commandline for valid argumensts
    ''' </summary>
    Friend Sub Validate()

        ' done lets the first primary argument found, in the order EP, ADDIN, MANU, PROJECT,
        ' decide which rules run; later blocks are skipped. issysident is set only by EP and ADDIN
        ' and gates the EPAPROFILE rule at the end.
        Dim done As Boolean = False
        Dim cls As clsCmdLineEntry
        Dim tempstr As String
        Dim issysident As Boolean = False

        'check argument "EP"
        If Not done Then
            cls = GetCmdLineEntry("EP")
            If Not cls Is Nothing Then
                done = True
                issysident = True
                ' Each listed argument present alongside EP is removed, so /EP /PROJECT=a.pw6
                ' keeps only EP.
                Call CheckCmdLineArgument(cls, "ADDIN")
                Call CheckCmdLineArgument(cls, "EXCLUSIVEADDIN")
                Call CheckCmdLineArgument(cls, "MANU")
                Call CheckCmdLineArgument(cls, "PROJECT")
                Call CheckCmdLineArgument(cls, "TEMPLATE")
                Call CheckCmdLineArgument(cls, "UITYPE")
                Call CheckCmdLineArgument(cls, "CONFIGSTRING")
                Call CheckCmdLineArgument(cls, "EPAPROFILE")
                Call CheckCmdLineArgument(cls, "WINDOWTYPE")
            End If
        End If

        'check argument "ADDIN"
        If Not done Then
            cls = GetCmdLineEntry("ADDIN")
            If Not cls Is Nothing Then
                done = True
                issysident = True
                ' ADDIN needs UITYPE; without it ADDIN is removed, yet done stays True, so the
                ' MANU and PROJECT rules are still skipped.
                Dim clsUITYPE As clsCmdLineEntry = GetCmdLineEntry("UITYPE")
                If clsUITYPE Is Nothing Then
                    Call PWUtil5.PWDebug.ShowError(modGlobalVariables.PWPO, "Cmdline-Argument not supported /ADDIN without /UITYPE!")
                    Call m_CmdCol.Remove(cls.Name)
                    cls = Nothing
                End If
            End If
            If Not cls Is Nothing Then
                Call CheckCmdLineArgument(cls, "MANU")
                Call CheckCmdLineArgument(cls, "PROJECT")
            Else
                ' This branch also runs when neither EP nor ADDIN was given, so EXCLUSIVEADDIN is
                ' then dropped.
                If Not GetCmdLineEntry("EXCLUSIVEADDIN") Is Nothing Then
                    Call PWUtil5.PWDebug.ShowError(modGlobalVariables.PWPO, "Cmdline-Argument not supported /EXCLUSIVEADDIN without /ADDIN!")
                    Call m_CmdCol.Remove("EXCLUSIVEADDIN")
                End If
            End If
            ' SEAMLESSMAINWINDOW is dropped unless EXCLUSIVEADDIN survived the check above.
            If Not Me.GetCmdLineEntry("SEAMLESSMAINWINDOW") Is Nothing Then
                If Me.GetCmdLineEntry("EXCLUSIVEADDIN") Is Nothing Then
                    Call PWUtil5.PWDebug.ShowError(modGlobalVariables.PWPO, "Cmdline-Argument not supported /SEAMLESSMAINWINDOW without /EXCLUSIVEADDIN!")
                    Call m_CmdCol.Remove("SEAMLESSMAINWINDOW")
                End If
            End If
        End If

        'check argument "MANU"
        If Not done Then
            cls = GetCmdLineEntry("MANU")
            If Not cls Is Nothing Then
                done = True
                Call CheckCmdLineArgument(cls, "TEMPLATE")
                Call CheckCmdLineArgument(cls, "PROJECT")
            End If
        End If

        'check argument "PROJECT"
        If Not done Then
            cls = GetCmdLineEntry("PROJECT")
            If Not cls Is Nothing Then
                done = True

                ' The extension is compared upper-cased, so a.Pw6 passes; anything other than PW6
                ' or PW5 removes PROJECT.
                tempstr = PWUtil5.clsFile.GetExtension(cls.Value).ToUpper
                If tempstr <> "PW6" And tempstr <> "PW5" Then
                    Call PWUtil5.PWDebug.ShowError(modGlobalVariables.PWPO, "Cmdline-Argument /" & cls.Name & ": File extension " & tempstr & " not supported!")
                    Call m_CmdCol.Remove(cls.Name)
                    cls = Nothing
                End If
            End If

            If Not cls Is Nothing Then
                Call CheckCmdLineArgument(cls, "TEMPLATE")
            Else

                ' Reached when PROJECT is absent or was just removed; a TEMPLATE must then end in
                ' TP6 or TP5. For /PROJECT=x.txt /TEMPLATE=y.tp5, PROJECT is dropped and the
                ' template kept.
                cls = GetCmdLineEntry("TEMPLATE")
                If Not cls Is Nothing Then
                    tempstr = PWUtil5.clsFile.GetExtension(cls.Value).ToUpper

                    If tempstr <> "TP6" AndAlso tempstr <> "TP5" Then

                        Call PWUtil5.PWDebug.ShowError(modGlobalVariables.PWPO, "Cmdline-Argument /" & cls.Name & ": File extension " & tempstr & " not supported!")
                        Call m_CmdCol.Remove(cls.Name)
                        cls = Nothing

                    End If
                End If

            End If

        End If

        'argument not set the EPAProfile if there was no Template defined
        If issysident Then

            'check argument "EPAPROFILE"
            If GetCmdLineEntry("TEMPLATE") Is Nothing Then
                ' Under EP, TEMPLATE and EPAPROFILE were already removed, so this rule only takes
                ' effect in the ADDIN case.
                If Not GetCmdLineEntry("EPAPROFILE") Is Nothing Then
                    Call PWUtil5.PWDebug.ShowError(modGlobalVariables.PWPO, "Cmdline-Argument not supported /EPAPROFILE without /TEMPLATE!")
                    Call m_CmdCol.Remove("EPAPROFILE")
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Removes invargument if present and reports it; cls only names the excluding argument in the
    ''' message.
    ''' </summary>
    Private Sub CheckCmdLineArgument(ByVal cls As clsCmdLineEntry, ByVal invargument As String)

        Dim inv As clsCmdLineEntry
        inv = GetCmdLineEntry(invargument)
        If Not inv Is Nothing Then
            Call PWUtil5.PWDebug.ShowError(modGlobalVariables.PWPO, "Cmdline-Argument /" & invargument & " not supported when /" & cls.Name & " is used!")
            Call m_CmdCol.Remove(invargument)
        End If

    End Sub

    ''' <summary>
    ''' initialise the collection from the CommandLine
    ''' </summary>
    ''' <param name="cmdline">the commandline string</param>
    ''' <param name="removeappname">True when the first string is the name of the application-EXE</param>
    Public Sub New(ByVal cmdline As String, Optional ByVal removeappname As Boolean = True)

        Dim arg, value As String

        ' Strips the program name: a quoted name is skipped through its closing quote, an unquoted
        ' one up to the first space.
        If removeappname AndAlso cmdline <> "" Then
            If cmdline.Substring(0, 1) = """" Then
                cmdline = cmdline.Substring(1)
                Call PWUtil5.clsStringUtil.NextString(cmdline, """")
            Else
                Call PWUtil5.clsStringUtil.NextString(cmdline, " ")
            End If
        End If

        m_CmdCol = New PWUtil5.clsCollection

        cmdline = cmdline.Trim
        While cmdline <> ""
            cmdline = cmdline.Trim()
            arg = PWUtil5.clsStringUtil.NextString(cmdline, " ")
            Dim pos As Integer
            ' Splitting on spaces breaks quoted values apart. For /PROJECT="a b.pw6" the first
            ' token is /PROJECT="a; its quote is not last and it does not end in a quote, so text
            ' up to the next quote is appended, restoring the whole token. A token ending in its
            ' only quote, like /X=", is always extended.
            pos = InStr(arg, """")
            If pos > 0 Then
                If pos < arg.Length Then
                    If arg.Substring(arg.Length - 1, 1) <> """" Then
                        arg &= " " & PWUtil5.clsStringUtil.NextString(cmdline, """") & """"
                    End If
                Else
                    arg &= " " & PWUtil5.clsStringUtil.NextString(cmdline, """") & """"
                End If
            End If

            ' This leaves the name in arg and the text after the first = in value; tokens without
            ' = get an empty value.
            If InStr(arg, "=") > 0 Then
                value = arg
                arg = PWUtil5.clsStringUtil.NextString(value, "=")
            Else
                value = ""
            End If

            ' Both / and - mark a named argument; surrounding quotes are stripped, giving PROJECT
            ' and a b.pw6 in the example above.
            If Left(arg, 1) = "/" Or Left(arg, 1) = "-" Then
                arg = arg.Substring(1)
                If value <> "" AndAlso Left(value, 1) = """" Then
                    value = Mid(value, 2)
                End If
                If value <> "" AndAlso Right(value, 1) = """" Then
                    value = Left(value, value.Length - 1)
                End If
            Else
                ' A token without / or - is taken as a project path, so app.exe file.pw6 yields
                ' PROJECT=file.pw6.
                If arg.Trim <> "" Then
                    value = arg
                    If value <> "" AndAlso Left(value, 1) = """" Then
                        value = Mid(value, 2)
                    End If
                    If value <> "" AndAlso Right(value, 1) = """" Then
                        value = Left(value, value.Length - 1)
                    End If
                    arg = "PROJECT"
                End If
            End If

            If arg <> "" Then
                ' Name is upper-cased while the key keeps the typed case. Unlike AddCmdLineEntry,
                ' a flag with an empty value such as /EP is still added.
                Call m_CmdCol.Add(New clsCmdLineEntry(arg.ToUpper, value), arg)
            End If

        End While

    End Sub
    ''' <summary>
    ''' clean up class
    ''' </summary>
    Protected Overrides Function Dispose(ByVal disposing As Boolean) As Boolean
        ' After this GetCmdLineEntry returns Nothing for every name.
        m_CmdCol = Nothing
        Return MyBase.Dispose(disposing)
    End Function
End Class
''' <summary>
''' one item of the collection
''' </summary>
Public Class clsCmdLineEntry

    Private m_Name As String = ""
    Private m_Value As String = ""
    ''' <summary>
    ''' initialise class
    ''' </summary>
    Friend Sub New(name As String, value As String)
        MyBase.New()
        m_Name = name
        m_Value = value
    End Sub
    ''' <summary>
    ''' the name of the entry
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Name = m_Name
        End Get
    End Property
    ''' <summary>
    ''' value of the cmd-parameter
    ''' </summary>
    Public ReadOnly Property Value As String
        Get
            Value = m_Value
        End Get
    End Property
End Class
End Namespace
