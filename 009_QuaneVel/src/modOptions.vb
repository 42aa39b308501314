' Builds the set of program options at startup. LoadOptions creates one object per option and
' registers each in ProgramParameterList under its Name. It then calls LoadProgOptions to
' overwrite the defaults with registry values and reads the last project path. Toolbar options
' live in a separate dictionary that starts empty and is filled only through AddToolbar. Because
' of that split, the registry loops in modOptionsBase never touch toolbar entries; they reach the
' profile only through the XML functions there. MainPW calls LoadOptions after MainLanguage exists
' and before the UI culture is set.
Imports Microsoft.Win32
Imports PWUtil5

Namespace QuaneVel
''' <summary>
''' Functions, which handle the registry access for different parameters to persist their state on a per system basis
''' </summary>
Module modOptions
  ''' <summary>
  ''' Loads program options and adds parameter objects to be able to persist the state on a per system basis
  ''' </summary>
  Public Sub LoadOptions() 'Option laden
    '** Initialize to default values **
    '* create ProgramParameterList *
    modGlobalVariables.ProgramParameterList = New Dictionary(Of String, clsProgramParameter)
    ' Recreating this dictionary drops any toolbar entries added earlier, so calling LoadOptions
    ' again resets toolbar state.
    modGlobalVariables.ProgramParameterToolbarList = New Dictionary(Of String, clsProgramParameter)
    '  ** create options

    '* ProgramParameterLanguage *
    modGlobalVariables.ProgramParameterLanguage = New clsProgramParameterLanguage
    ' Dictionary.Add throws ArgumentException on a duplicate key, so every parameter class must
    ' report a distinct Name.
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterLanguage.Name, modGlobalVariables.ProgramParameterLanguage)

    '* ProgramParameterProjectReload *
    modGlobalVariables.ProgramParameterProjectReload = New clsProgramParameterProjectReload
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterProjectReload.Name, modGlobalVariables.ProgramParameterProjectReload)

    '* ProgramParameterSingleInstance *
    modGlobalVariables.ProgramParameterSingleInstance = New clsProgramParameterSingleInstance
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterSingleInstance.Name, modGlobalVariables.ProgramParameterSingleInstance)

    '* ProgramParameterMemoryManagement *
    modGlobalVariables.ProgramParameterMemoryManagement = New clsProgramParameterMemoryManagement
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterMemoryManagement.Name, modGlobalVariables.ProgramParameterMemoryManagement)

    '* ReloadProjectLayout *
    modGlobalVariables.ProgramParameterReloadProjectLayout = New clsProgramParameterReloadProjectLayout
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterReloadProjectLayout.Name, modGlobalVariables.ProgramParameterReloadProjectLayout)

    '* ProjectAutoconnect *
    modGlobalVariables.ProgramParameterProjectAutoconnect = New clsProgramParameterProjectAutoconnect
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterProjectAutoconnect.Name, modGlobalVariables.ProgramParameterProjectAutoconnect)

    '* ProgramParameterOpenDTMWindowMaximized *
    modGlobalVariables.ProgramParameterOpenDTMWindowMaximized = New clsProgramParameterOpenDTMWindowMaximized
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterOpenDTMWindowMaximized.Name, modGlobalVariables.ProgramParameterOpenDTMWindowMaximized)

    '* ShowDTMErrorMessages *
    modGlobalVariables.ProgramParameterShowDTMErrorMessages = New clsProgramParameterShowDTMErrorMessages
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterShowDTMErrorMessages.Name, modGlobalVariables.ProgramParameterShowDTMErrorMessages)

    '* ShowStartupWizard *
    modGlobalVariables.ProgramParameterShowStartupWizard = New clsProgramParameterShowStartupWizard
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterShowStartupWizard.Name, modGlobalVariables.ProgramParameterShowStartupWizard)

    '* DiagnosisScan *
    modGlobalVariables.ProgramParameterDiagnosisScan = New clsProgramParameterDiagnosisScan
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterDiagnosisScan.Name, modGlobalVariables.ProgramParameterDiagnosisScan)

    '* ProgramParameterShowProgressWindow *
    modGlobalVariables.ProgramParameterShowProgressWindow = New clsProgramParameterShowProgressWindow
    ' The explicit cast to clsProgramParameter is a widening conversion. It stores the same object
    ' as the plain Add calls do.
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterShowProgressWindow.Name, CType(modGlobalVariables.ProgramParameterShowProgressWindow, clsProgramParameter))

    '* ProgramParameterShowStatusbar *
    modGlobalVariables.ProgramParameterShowStatusbar = New clsProgramParameterShowStatusbar
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterShowStatusbar.Name, CType(modGlobalVariables.ProgramParameterShowStatusbar, clsProgramParameter))

    '* ProgramParameterShowMenubar *
    modGlobalVariables.ProgramParameterShowMenubar = New clsProgramParameterShowMenubar
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterShowMenubar.Name, CType(modGlobalVariables.ProgramParameterShowMenubar, clsProgramParameter))

    '* ProgramParameterClassicView *

    modGlobalVariables.ProgramParameterClassicView = New clsProgramParameterClassicView
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterClassicView.Name, CType(modGlobalVariables.ProgramParameterClassicView, clsProgramParameter))

    '* ProgramParameterUseExternalCatalogScanner *
    modGlobalVariables.ProgramParameterUseExternalCatalogScanner = New clsProgramParameterUseExternalCatalogScanner
    ' Every option must be registered before LoadProgOptions runs next, since that call only reads
    ' values for parameters already in the list.
    modGlobalVariables.ProgramParameterList.Add(modGlobalVariables.ProgramParameterUseExternalCatalogScanner.Name, modGlobalVariables.ProgramParameterUseExternalCatalogScanner)

    '** modify default values **
    LoadProgOptions()

    '* save state of project
    modGlobalVariables.LastProject = clsRegistry.GetSettingExt(modGlobalVariables.QuaneVelSystemInformation.LocalMachineRegistryPath, "Settings", "LastProject", "")

  End Sub

  '---------------------------------------------------------------------------------------------------------
  ' Add Toolbar to Optionlist (Open 4.10)
  Public Sub AddToolbar(name As String, visible As Boolean)
    Dim param As clsProgramParameterToolbar = Nothing

    ' A repeated name reuses the existing entry instead of adding a second one. AddToolbar("X",
    ' True) followed by AddToolbar("X", False) leaves one entry with value False.
    If modGlobalVariables.ProgramParameterToolbarList.ContainsKey(name) = True Then
      ' The cast back to clsProgramParameterToolbar holds because entries in this list are created
      ' by AddToolbar.
      param = CType(modGlobalVariables.ProgramParameterToolbarList.Item(name), clsProgramParameterToolbar)
    Else
      param = New clsProgramParameterToolbar(name)
      ' Stored as the base type so that GetXmlProgramParameter and SetXmlProgramParameter can
      ' handle toolbar entries like any other parameter.
      modGlobalVariables.ProgramParameterToolbarList.Add(name, CType(param, clsProgramParameter))
    End If
    ' Runs for both new and existing entries, so the caller's visibility always replaces the
    ' stored or default value.
    param.Value = visible
  End Sub
End Module
End Namespace
