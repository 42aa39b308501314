' Opens help for the current language, either as an online page or as a local HTML file under the
' install folder's help directory. CheckOnlineHelp requests the online page in an action passed to
' AsyncResultFactory.StartAction and, only on an OK response, sets a shared flag. ShowHelp reads
' that flag, so online help is used only after CheckOnlineHelp has succeeded. Otherwise ShowHelp
' falls back to the local file, once CheckHelp confirms it exists. ShowLicenceInfo opens a PDF in
' the install folder.
Imports System.IO
Imports QuaneVel.PluginManager
Imports PWUtil5
Imports System.Net
Imports System.Windows.Forms

Namespace QuaneVel
Public class clsHelp 


    Const CHELPPAGE As String = "https://onlinehelp.example/"
    Const CLICENCEINFO As String = "PW6-Licences.pdf"
    Const CLOCALHELPFILE As String = "help"

    ''' <summary>
    ''' Set from inside the StartAction call in CheckOnlineHelp and read by ShowHelp; nothing in
    ''' this class sets it back to False.
    ''' </summary>
    Private Shared m_OnlineHelpAvailable As Boolean = False

    ''' <summary>
    ''' The address of the online help: the setting Settings\OnlineHelp, else CHELPPAGE.
    ''' </summary>
    Private Shared ReadOnly Property HelpPage As String
        Get
            Return CStr(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath, "Settings", "OnlineHelp", CHELPPAGE))
        End Get
    End Property

    Public Shared Sub CheckOnlineHelp()

        AsyncResultFactory.StartAction(Sub(state As Object)

                                           Try

                                               ' The URL is HelpPage joined directly to
                                               ' MainLanguage.Helpfile with no separator added, so
                                               ' the configured address must end in "/", as
                                               ' CHELPPAGE does.
                                               Dim httpreq As HttpWebRequest = DirectCast(WebRequest.Create(New Uri(HelpPage & MainLanguage.Helpfile)), HttpWebRequest)
                                               Using httpresp As HttpWebResponse = DirectCast(httpreq.GetResponse(), HttpWebResponse)


                                               ' GetResponse throws for error statuses, and the
                                               ' Catch below swallows that, so the flag stays
                                               ' False; only an OK response turns online help on.
                                               If httpresp.StatusCode = HttpStatusCode.OK Then

                                                   m_OnlineHelpAvailable = True

                                               End If
                                               End Using


                                           Catch
                                               'no internet connection
                                           End Try

                                       End Sub)

    End Sub
    Public Shared Sub ShowHelp()

        If m_OnlineHelpAvailable Then

            Process.Start(HelpPage & MainLanguage.Helpfile)

        Else

            If CheckHelp() = True Then
                Dim i_HF As String

                ' Forward slashes in Helpfile become backslashes for a Windows path, so for
                ' example "en/index" gives <Path>\help\en\index.html, the same path CheckHelp has
                ' just tested.
                i_HF = System.IO.Path.Combine(QuaneVelSystemInformation.Path, CLOCALHELPFILE, MainLanguage.Helpfile.Replace("/", "\")) & ".html"

                ' i_HF is already built from QuaneVelSystemInformation.Path; when that path is
                ' rooted, Path.Combine returns i_HF unchanged.
                Process.Start(Path.Combine(QuaneVelSystemInformation.Path, i_HF))
            End If

        End If

    End Sub
    Public Shared Sub ShowLicenceInfo()
        ' Started through the shell, so the PDF opens in whatever program is registered for that
        ' file type.
        Process.Start(Path.Combine(QuaneVelSystemInformation.Path, CLICENCEINFO))
    End Sub


    Public Shared Function CheckHelp() As Boolean
        ' If the local file is missing, MSG_NOHELP_INSTALLED is shown and False is returned, so nothing is
        ' opened.
        If File.Exists(Path.Combine(QuaneVelSystemInformation.Path, CLOCALHELPFILE, MainLanguage.Helpfile.Replace("/", "\")) & ".html") = False Then
            ShowMessage(MSG_NOHELP_INSTALLED, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0L, "")
            Return False
        Else
            Return True
        End If
    End Function

End Class
End Namespace
