' Decides at startup whether to open an add-in, a project or a template, taking the choice from
' command-line entries or from the startup dialog. ShowStartUpWizard resolves the add-in and its
' settings into the fields. It then either starts a template open, whose callback later runs
' ShowAddinWindow, or calls ShowAddinWindow directly. ShowAddinWindow may first load an EPA
' profile and wait for the matching StartAsyncAction event, which calls it again on the GUI thread
' through the invoker. The object disposes itself once a window is requested or a step fails, so
' the fields matter only until then.
Option Strict Off
Option Explicit On

Imports PWUtil5

Namespace QuaneVel


Friend Class clsStartupWizard
    Inherits clsPWBase
    Private m_CmdLine As clsCmdLine = Nothing

    ''' <summary>
    ''' UI type, config string, EPA profile, window type and layout id for the chosen add-in;
    ''' ShowStartUpWizard fills them and ShowAddinWindow consumes them.
    ''' </summary>
    Private m_UiType As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType
    Private m_UiTypeInfo As String = ""
    Private m_Addin As JALREFEN.Interfaces.IQuaneVelAddinKernel = Nothing
    Private m_EpaProfile As String = ""
    Private m_WindowType As String = ""
    Private m_LayoutRefId As String = ""
    Public Sub New(ByVal cmdline As clsCmdLine)
        m_CmdLine = cmdline
    End Sub

    Protected Overrides Function Dispose(disposing As Boolean) As Boolean
        m_CmdLine = Nothing
        m_UiTypeInfo = ""
        m_Addin = Nothing
        Return MyBase.Dispose(disposing)
    End Function

    Private Sub ShowAddinWindow()
        Dim success As Boolean
        Dim epaprof As String
        Try
            PWDebug.TraceIn()
            success = True

            ' The profile field is cleared before loading, so the second call, made after the load
            ' completes, goes straight to showing the window. The handler is attached before
            ' LoadProfile so that the completion event cannot be missed.
            If m_EpaProfile <> "" Then
                epaprof = m_EpaProfile
                m_EpaProfile = ""
                AddHandler PWPOUiKernel.StartAsyncActionEvent, AddressOf QuaneVelUIKernel_StartAsyncAction
                ' Reset Handler of Error Handling is stopping Progrgam. SotW Report 084
                success = Not ProfileCol.LoadProfile(epaprof, m_LayoutRefId)
                ' A False from LoadProfile means nothing is pending, so the handler is dropped and
                ' the window is shown now. Otherwise this call ends and
                ' QuaneVelUIKernel_StartAsyncAction resumes the work.
                If success = True Then
                    RemoveHandler PWPOUiKernel.StartAsyncActionEvent, AddressOf QuaneVelUIKernel_StartAsyncAction
                End If
            End If

            If success = True Then
                Dim showwindow As Boolean = True
                Dim showcontent As Boolean = True
                Dim wdt As JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp
                ' A non-empty ProgId means the UI opens as a separate window rather than through
                ' the add-in's own application start; its content is shown modally only for the
                ' two modal display types.
                If modUseCase.GetUserInterfaceProgId(m_Addin, m_UiType, m_UiTypeInfo, wdt, False) <> "" Then
                    showwindow = False
                    If wdt <> JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.ID_MODAL_SIZINGBORDER And wdt <> JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.ID_MODAL_FIXEDBORDER Then
                        showcontent = False
                    End If
                End If
                If showwindow = True Then
                    m_Addin.BeginStartApplication(m_UiType, m_UiTypeInfo, Nothing, Nothing)
                Else
                    ' An explicit window type overrides the display type: MDI in any letter case
                    ' gives a non-modal window, and any other non-empty value gives a modal one.
                    If m_WindowType <> "" Then
                        showcontent = m_WindowType.ToUpper <> "MDI"
                    End If
                    If showcontent = True Then
                        PWUtil5.AsyncActionHelper.ShowModalWindow(PWPOUiKernel, m_Addin, m_UiType, m_UiTypeInfo, Nothing)
                    Else
                        PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), m_Addin, m_UiType, m_UiTypeInfo, Nothing, Nothing)
                    End If
                End If
                ' Disposing here ends the wizard once the window request has been issued.
                Dispose()
            End If
            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when the caller should carry on normally, and False when an open-project or
    ''' open-template action has been started that takes over. A SANDBOX command-line entry skips
    ''' all handling and returns True.
    ''' </summary>
    Friend Function ShowStartUpWizard(recentfiles As String()) As Boolean
        Dim success As Boolean = True
        Dim entry As clsCmdLineEntry = m_CmdLine.GetCmdLineEntry("SANDBOX")
        If entry Is Nothing Then
            Dim showwizard As Boolean = ProgramParameterShowStartupWizard.Value
            Dim manufacturer As String = ""
            Dim manufact As Boolean = False
            Dim eps As Collection
            Dim ep As clsEntryPointDesc

            Dim ProjectTemplateFile As String = ""

            m_Addin = Nothing
            ' MANU sets a manufacturer filter and forces the wizard on. EP and ADDIN are then not
            ' read at all, so no add-in is preselected.
            entry = m_CmdLine.GetCmdLineEntry("MANU")
            If entry IsNot Nothing Then
                manufacturer = entry.Value
                showwizard = True
            Else
                entry = m_CmdLine.GetCmdLineEntry("EP")
                ' EP is expanded into ADDIN, UITYPE, CONFIGSTRING, TEMPLATE, EPAPROFILE and
                ' WINDOWTYPE entries, which the ADDIN block below reads, so this expansion must
                ' run first.
                If entry IsNot Nothing Then
                    ep = New clsEntryPointDesc(entry.Value)
                    m_CmdLine.AddCmdLineEntry("ADDIN", ep.AddinId)
                    m_CmdLine.AddCmdLineEntry("UITYPE", ep.UiTyp.ToString)
                    m_CmdLine.AddCmdLineEntry("CONFIGSTRING", ep.UiTypInfo)
                    m_CmdLine.AddCmdLineEntry("TEMPLATE", ep.Template)
                    m_CmdLine.AddCmdLineEntry("EPAPROFILE", ep.EpaProfile)
                    m_CmdLine.AddCmdLineEntry("WINDOWTYPE", ep.WindowType)
                End If

                entry = m_CmdLine.GetCmdLineEntry("ADDIN")
                If entry IsNot Nothing Then
                    Dim AddinId As String
                    AddinId = entry.Value

                    For Each aw As clsAddinWrapper In ADDINCol
                        If aw.AddinDesc.Id = AddinId Then
                            m_Addin = aw.Addin
                            Exit For
                        End If
                    Next
                    If m_Addin Is Nothing Then
                        PWDebug.ShowError(PWPO, "Cmline argument /ADDIN: Addin not found!")
                    Else
                        entry = m_CmdLine.GetCmdLineEntry("UITYPE")
                        If entry IsNot Nothing Then
                            Try
                                ' Val takes the leading number of the text before the cast to the
                                ' enum, so "3" gives 3 and non-numeric text gives 0.
                                m_UiType = CType(Val(entry.Value), JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType)
                            Catch ex As Exception
                                PWDebug.ShowError(PWPO, "Cmline argument /UITYPE: Invalid UITYPE")
                            End Try
                        Else
                            ' A missing UITYPE is reported, but processing continues with the UI
                            ' type field unchanged.
                            PWDebug.ShowError(PWPO, "Cmline argument /ADDIN: Cmdline argument UITYPE not found")
                        End If



                        entry = m_CmdLine.GetCmdLineEntry("CONFIGSTRING")
                        If entry IsNot Nothing Then
                            m_UiTypeInfo = entry.Value
                        End If
                        entry = m_CmdLine.GetCmdLineEntry("WINDOWTYPE")
                        If entry IsNot Nothing Then
                            m_WindowType = entry.Value
                        End If

                        entry = m_CmdLine.GetCmdLineEntry("TEMPLATE")
                        If entry IsNot Nothing Then
                            ProjectTemplateFile = entry.Value

                            ' An EPA profile is taken only when a template is also given.
                            entry = m_CmdLine.GetCmdLineEntry("EPAPROFILE")
                            If entry IsNot Nothing Then
                                m_EpaProfile = entry.Value
                            End If
                        End If
                    End If
                End If
            End If

            If m_Addin Is Nothing And showwizard Then
                Dim awp As clsCollection
                Dim awpi As clsCollection
                Dim mid As clsCollection
                Dim menuitems As ObjectModel.ReadOnlyCollection(Of JALREFEN.Classes.QuaneVelMenuItem)

                Dim res As String
                Dim getmenu As IAsyncResult

                awpi = New clsCollection
                ' Registry entry points are collected in awpi, keyed by their Id and filtered by
                ' manufacturer when one was given; invalid descriptions are skipped.
                eps = clsRegistry.EnumerateSections(Microsoft.Win32.Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath & "\EntryPoints")
                If eps IsNot Nothing Then
                    For ni As Integer = 1 To eps.Count
                        ep = New clsEntryPointDesc(CStr(eps.Item(ni)))
                        If ep.Valid Then
                            manufact = True
                            If manufacturer <> "" Then
                                manufact = ep.Manufacturer = manufacturer
                            End If
                            If manufact Then
                                awpi.Add(ep, ep.Id, Nothing, Nothing)
                            End If
                        End If
                    Next
                End If

                ' awp and mid are parallel lists: position n holds an add-in kernel and one of its
                ' menu items, and the dialog's Addi: result indexes both.
                awp = New clsCollection
                mid = New clsCollection
                For Each aw As clsAddinWrapper In ADDINCol
                    manufact = True
                    If manufacturer <> "" Then
                        manufact = aw.AddinDesc.Manufacturer = manufacturer
                    End If
                    If manufact Then
                        getmenu = Nothing
                        getmenu = aw.Addin.BeginGetMenu(If(aw.AddinDesc.Id = "{97FF25D2-9CEE-4CF9-9B6D-23EC61057197}", JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_MENU_EPA, JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_MENU_EPA), Nothing, Nothing, Nothing)
                        If getmenu IsNot Nothing Then
                            menuitems = aw.Addin.EndGetMenu(getmenu)
                            If menuitems IsNot Nothing Then
                                For iei As Integer = 0 To menuitems.Count - 1
                                    ' manufact is reused here as a not-yet-covered flag. A menu
                                    ' item whose add-in id, UI type and config string match an
                                    ' entry point renames that entry point with its caption
                                    ' instead of being listed a second time.
                                    manufact = True
                                    For ni As Integer = 1 To awpi.Count

                                        ep = CType(awpi.Item(ni, Nothing), clsEntryPointDesc)
                                        If ep.AddinId = aw.AddinDesc.Id And ep.UiTyp = menuitems(iei).UiTyp And ep.UiTypInfo = menuitems(iei).UiTypInfo Then
                                            ep.Name = menuitems(iei).Caption
                                            manufact = False
                                            Exit For
                                        End If
                                    Next
                                    If manufact Then
                                        awp.Add(aw.Addin, Nothing, Nothing, Nothing)
                                        mid.Add(menuitems(iei), Nothing, Nothing, Nothing)
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
                Using fs As New frmStartup
                    res = fs.OpenDiaolog(recentfiles, mid, awpi)
                End Using
                If res <> "" Then
                    ' NextString takes the text before the first colon and leaves the rest in res.
                    ' For example, "Addi:3" selects the Addi: case with res = "3"; the Tpl and Epa
                    ' tags are padded with a space to four letters.
                    Select Case clsStringUtil.NextString(res, ":") & ":"
                        Case "File:"
                            success = False
                            SOLRIRELAction.BeginOpenProject(clsGuid.GetGuid(False), res, JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK, Nothing, Nothing)
                        Case "Tpl :"
                            success = False
                            SOLRIRELAction.BeginOpenTemplate(clsGuid.GetGuid(False), res, JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK, Nothing, Nothing)
                        Case "Open:"
                            ' The project action is started with an empty path, and success turns
                            ' False only when it returns an async result.
                            If SOLRIRELAction.BeginOpenProject(clsGuid.GetGuid(False), "", JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK, Nothing, Nothing) IsNot Nothing Then
                                'IAsynchResult wird vom Aufrufer gesetuped
                                success = False
                            End If
                        Case "Addi:"
                            Dim awc As JALREFEN.Interfaces.IQuaneVelAddinKernel
                            Dim mi As JALREFEN.Classes.QuaneVelMenuItem
                            ' Val(res) is the 1-based position shared by awp and mid.
                            awc = CType(awp.Item(Val(res), Nothing), JALREFEN.Interfaces.IQuaneVelAddinKernel)
                            mi = CType(mid.Item(Val(res), Nothing), JALREFEN.Classes.QuaneVelMenuItem)
                            AsyncActionHelper.ShowModalWindow(PWPOUiKernel, awc, mi.UiTyp, mi.UiTypInfo, Nothing)

                        Case "Epa :"
                            ' Here res is the entry point's Id, the key it was added under. Its
                            ' add-in and settings are copied into the fields and then handled
                            ' below like command-line input.
                            ep = CType(awpi.Item(res, Nothing), clsEntryPointDesc)
                            If ep IsNot Nothing Then
                                For Each aw As clsAddinWrapper In ADDINCol
                                    If aw.AddinDesc.Id = ep.AddinId Then
                                        m_Addin = aw.Addin
                                        Exit For
                                    End If
                                Next
                                If m_Addin IsNot Nothing Then
                                    m_UiType = ep.UiTyp
                                    m_UiTypeInfo = ep.UiTypInfo
                                    m_EpaProfile = ep.EpaProfile
                                    ProjectTemplateFile = ep.Template
                                    m_WindowType = ep.WindowType
                                End If
                            End If
                    End Select
                End If
            End If

            If m_Addin IsNot Nothing Then
                ' With a template, the template is opened first and OpenProjectCallback shows the
                ' window afterwards; if the open does not start, the wizard disposes without
                ' showing a window. Without a template, the window is shown right away.
                If ProjectTemplateFile <> "" Then
                    If SOLRIRELAction.BeginOpenTemplate(clsGuid.GetGuid(False), ProjectTemplateFile, JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK, AddressOf OpenProjectCallback, Nothing) Is Nothing Then
                        Dispose()
                    Else
                        success = False
                    End If
                Else
                    ShowAddinWindow()
                End If
            Else
                ' No add-in was resolved, so there is nothing more to show and the wizard ends
                ' here.
                Dispose()
            End If
        End If
        Return success
    End Function

    ''' <summary>
    ''' Runs when the template open finishes. On success, ShowAddinWindow is marshalled to the GUI
    ''' thread through the program's invoker; otherwise the wizard is disposed.
    ''' </summary>
    Private Sub OpenProjectCallback(result As IAsyncResult)
        Try
            PWDebug.TraceIn()
            If CType(result, AsyncResult(Of Boolean)).EndInvoke() Then
                CType(PWPO, JALREFEN.Interfaces.IQuaneVelGUIThreadInvoker).BeginInvoke(New ShowAddinWindowDelegate(AddressOf ShowAddinWindow))
            Else
                Dispose()
            End If
            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub
    Private Delegate Sub ShowAddinWindowDelegate()


    ''' <summary>
    ''' Ignores actions whose InvokeId differs from m_LayoutRefId. For the matching action, the
    ''' handler detaches itself so it fires once, then resumes ShowAddinWindow on the GUI thread, or
    ''' disposes on failure.
    ''' </summary>
    Private Sub QuaneVelUIKernel_StartAsyncAction(sender As Object, e As JALREFEN.EventArgs.QuaneVelEventActionStartAsyncActionArgs)
        If m_LayoutRefId = e.InvokeId Then
            RemoveHandler PWPOUiKernel.StartAsyncActionEvent, AddressOf QuaneVelUIKernel_StartAsyncAction
            If e.Success Then
                CType(PWPO, JALREFEN.Interfaces.IQuaneVelGUIThreadInvoker).BeginInvoke(New ShowAddinWindowDelegate(AddressOf ShowAddinWindow))
            Else
                Dispose()
            End If


        End If
    End Sub

End Class
End Namespace
