Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Threading
Imports JALREFEN
Imports System.Globalization
Imports PWUtil5
Imports JALREFEN.Interfaces

Namespace QuaneVel
Module modMainPW
#Region " Dimensions "
  Private m_ExclusiveAddinId As String = ""
#End Region

#Region " Public Functions "

  Public ReadOnly Property ExclusiveAddinId() As String
    Get
      Return m_ExclusiveAddinId
    End Get
  End Property

  Public Sub MainPW(ByVal systeminformation As IQuaneVelSystemInformation, ByVal cmdline As clsCmdLine, ByVal singleinstancemutexid As String)
    Dim ver As New QuaneVelVersion
    Dim responseKernel As IAsyncResult = Nothing
    Dim SeamlessMainWindow As Boolean = False
    Dim ExclusiveAddin As Boolean = False
    Dim cmdEntry As clsCmdLineEntry = Nothing
    Dim res As Boolean = True
    Dim addinState As Object
    Dim addinDescription As clsAddinDesc
    Dim regpath As String = modGlobalVariables.QuaneVelSystemInformation.LocalMachineRegistryPath

    ' Must run before any form is created, or the controls keep the classic style.
    Application.EnableVisualStyles()

    'set descriptors for debugging
    PWDebug.AddDescriptorType(GetType(clsProfile))

    'Version öffnen
    LoadVersion(ver)
    modGlobalVariables.CompanyStr = ver.companymainscreen


    ' Only the presence of the entry matters; its value is not read.
    ExclusiveAddin = (cmdline.GetCmdLineEntry("EXCLUSIVEADDIN") IsNot Nothing)
    ' SEAMLESSMAINWINDOW is honored only together with EXCLUSIVEADDIN.
    If ExclusiveAddin Then SeamlessMainWindow = (cmdline.GetCmdLineEntry("SEAMLESSMAINWINDOW") IsNot Nothing)

    If ExclusiveAddin Then
      'try get addin and save it
      cmdEntry = cmdline.GetCmdLineEntry("ADDIN")
      ' Without an ADDIN entry cmdEntry stays Nothing, so the add-in filter below does not apply
      ' even in exclusive mode.
      If Not cmdEntry Is Nothing Then m_ExclusiveAddinId = cmdEntry.Value
    End If

    'StartForm Interface generieren
    modGlobalVariables.StartForm = New frmStart(clsGuid.GetGuid(False), False, "", Nothing)
    modGlobalVariables.StartForm.Show()

    'Tempfile Klasse instanzieren
    modGlobalVariables.TempFiles = New clsTempFile

    'set apartment state of main thread
    Dim apartmentstate As String = UCase(Trim(clsRegistry.GetRegValue(Registry.LocalMachine, regpath, "", "ApartmentThreadType", "")))
    ' Mono cannot change the apartment of the running thread; it keeps its state there.
    Try
    If apartmentstate = "MTA" Then
      'better use MTA to avoid "Can not call invoke or BeginInvoke on a control until self control handle has been created" exceptions
      Thread.CurrentThread.TrySetApartmentState(System.Threading.ApartmentState.MTA)
    Else
      ' The registry value is trimmed and upper-cased, so " mta " also selects MTA. Anything else,
      ' including a missing or empty value, selects STA.
      Thread.CurrentThread.SetApartmentState(System.Threading.ApartmentState.STA)
    End If
    Catch ex As ThreadStateException
    End Try

    'Language
    modGlobalVariables.MainLanguage = New clsLanguage(systeminformation, "PWLNG", _
                                                      "PWHLPGER.CHM", _
                                                      "GER", _
                                                      "Deutsch", _
                                                      &H407)

    'Load Main Options
    LoadOptions()

    'Diagnosis
    DiagnosisInfo.SetLanguage(MainLanguage)

    'Set main thread language so static resources can be loaded
    Thread.CurrentThread.CurrentUICulture = New CultureInfo(MainLanguage.SelectedLCID)

    'check online help availability
    clsHelp.CheckOnlineHelp()

    ' PWPO exists before the kernel is loaded, so it can be passed to BeginInitialise and message
    ' boxes work if loading fails.
    modGlobalVariables.PWPO = New clsPWPO(systeminformation)

    ' the ui interface is required to show info messages, even if the startup does fail
    modGlobalVariables.PWPOUiKernel = modGlobalVariables.PWPO

    '** export systeminformation to Print assembly **
    QuaneVel.Print.clsShared.QuaneVelSystemInformation = systeminformation
    QuaneVel.Print.clsShared.MainLanguage = modGlobalVariables.MainLanguage

    modGlobalVariables.SOLRIREL = Nothing
    'Business Object Checken

    Dim obj As Object = LoadObjectByReg(regpath, "SOLRIREL", "IQuaneVelKernel")
    ' A missing object, or one that does not implement IQuaneVelKernel, leaves res False. All
    ' later steps are then skipped and only PrepareTerminate runs.
    If TypeOf obj Is IQuaneVelKernel Then
      modGlobalVariables.SOLRIREL = CType(obj, IQuaneVelKernel)
      If modGlobalVariables.SOLRIREL Is Nothing Then
        res = False
      End If
    Else
      res = False
    End If

    If res Then
      '** set data to print assembly **
      QuaneVel.Print.clsShared.SOLRIREL = modGlobalVariables.SOLRIREL
      ' These casts throw if the kernel lacks one of the interfaces. The exception then reaches
      ' the handler in Main.
      modGlobalVariables.SOLRIRELError = CType(modGlobalVariables.SOLRIREL, IQuaneVelErrorHandler)
      modGlobalVariables.SOLRIRELInt = CType(modGlobalVariables.SOLRIREL, JALREFEN.Intern.Interfaces.IQuaneVelKernelInt)
      modGlobalVariables.SOLRIRELAction = CType(modGlobalVariables.SOLRIREL, IQuaneVelAction)
      ' res is reset so that a Nothing result from BeginInitialise counts as a failed kernel
      ' start.
      res = False
      responseKernel = modGlobalVariables.SOLRIRELInt.BeginInitialise(modGlobalVariables.PWPO, Nothing, Nothing)
      If Not (responseKernel Is Nothing) Then
        res = modGlobalVariables.SOLRIRELInt.EndInitialise(responseKernel)
      End If
    End If

    If res Then
      ' everything is fine up to here
      modGlobalVariables.PWUA = modGlobalVariables.SOLRIRELInt.UserAuthentication
      modGlobalVariables.PWDB = modGlobalVariables.SOLRIREL.Database 'default database
    End If

    If res Then
      ' The command line is validated only once the kernel is up.
      cmdline.Validate()
      'Initialize PWPO before anything else happens
      modGlobalVariables.PWPO.Initialize()

      modGlobalVariables.ProfileCol = New clsProfileCollection(ExclusiveAddin, SeamlessMainWindow)

      If Not cmdline.GetCmdLineEntry("SANDBOX") Is Nothing Then
        modGlobalVariables.SandboxMode = True
      End If

      'Addins Laden()
      modGlobalVariables.ADDINCol = New List(Of clsAddinWrapper)
      'get all .ADDIN files
      Dim addindescriptions = clsAddinWrapper.FactoryGetAddinDescriptions()

      For Each de As KeyValuePair(Of String, clsAddinDesc) In addindescriptions
        Dim exclusiveAddinMatched As Boolean = False
        addinDescription = de.Value

        ' The default state 1 means load. With an ADDIN entry on the command line, every other
        ' add-in gets 0, and the named one loads without reading the registry.
        addinState = 1
        'exclusive addin setting overrides user setting
        If Not cmdEntry Is Nothing Then
          If cmdEntry.Value <> addinDescription.Id Then
            addinState = 0
          Else
            exclusiveAddinMatched = True
          End If
        End If

        'load addin if enabled by user
        If addinState = 1 AndAlso Not exclusiveAddinMatched Then
          'get setting if not already set by command line
          '        checken ob addin aktiviert ist
          addinState = clsRegistry.GetRegValue(Registry.LocalMachine, regpath, "PWADDIN_SETTINGS", addinDescription.Id, Nothing)
          If addinState Is Nothing Then
            addinState = addinDescription.AddinState
          End If
        End If

        'Try loading addin if externally enabled
        If addinState = 1 Then
          ' An add-in that cannot be loaded (FactoryLoadAddin gives Nothing) stays out of the list.
          Dim addinWrapper As clsAddinWrapper = clsAddinWrapper.FactoryLoadAddin(addinDescription)
          If addinWrapper IsNot Nothing Then modGlobalVariables.ADDINCol.Add(addinWrapper)
        End If
      Next
    End If

    If res Then
      'status übertragen
      CType(modGlobalVariables.PWPO, IPWLanguage).Update()
      ' The main form is created only after the add-in loop, so ADDINCol is complete when it is
      ' constructed.
      modGlobalVariables.MainForm = New frmMain(cmdline, ExclusiveAddin, SeamlessMainWindow, singleinstancemutexid)
      modGlobalVariables.PWPO.AddWindow("", modGlobalVariables.MainForm)
      ' Application.Run blocks until the main form closes. PrepareTerminate below runs both after
      ' a normal run and after a failed start.
      Application.Run(modGlobalVariables.MainForm)
    End If

    ' MainForm gibt Application End erst frei, wenn wirklich Exit
    PrepareTerminate()
  End Sub

  Public Sub PrepareTerminate()
    ' Teardown only happens if PWPO was created. It still runs after a failed kernel start, and
    ' then the kernel termination is skipped because SOLRIRELInt is Nothing.
    If Not modGlobalVariables.PWPO Is Nothing Then
      Dim responseKernel As IAsyncResult
      If Not modGlobalVariables.SOLRIRELInt Is Nothing Then
        responseKernel = modGlobalVariables.SOLRIRELInt.BeginTerminate(Nothing, Nothing)
        If Not responseKernel Is Nothing Then
          modGlobalVariables.SOLRIRELInt.EndTerminate(responseKernel)
        End If
      End If

      'Shared Dictionary getrennt löschen
      SharedVariables.Terminate()

      ' destory object and some references
      ' plugins are in kernel, so kernel has to be terminated before
      modGlobalVariables.ADDINCol = Nothing
      modGlobalVariables.ProfileCol = Nothing
      modGlobalVariables.PWPOUiKernel = Nothing
      ' PWPOUiKernel points to the same object and is cleared before Dispose. After this,
      ' ShowMessage can no longer be used.
      modGlobalVariables.PWPO.Dispose()
      modGlobalVariables.PWPO = Nothing
      modGlobalVariables.SOLRIREL = Nothing
      modGlobalVariables.SOLRIRELError = Nothing
      modGlobalVariables.SOLRIRELInt = Nothing
      modGlobalVariables.SOLRIRELAction = Nothing
      modGlobalVariables.PWUA = Nothing
      modGlobalVariables.PWDB = Nothing
      ' TempFiles is created before PWPO in MainPW, so whenever PWPO exists TempFiles is set too.
      modGlobalVariables.TempFiles.Dispose()
      modGlobalVariables.TempFiles = Nothing ' No Methodcalls after that
    End If

  End Sub

#End Region

End Module
End Namespace
