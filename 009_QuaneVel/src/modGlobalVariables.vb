' Application-wide state shared by the modules: kernel and UI interfaces, main forms, language,
' database and the program parameter objects. Apart from the fields with initializers, each starts
' as Nothing, so code that reads them depends on an earlier assignment. LoadObject uses
' QuaneVelSystemInformation and PWPO, and frmWindowList uses MainLanguage, MainForm and PWPO.
Option Strict On
Imports JALREFEN.Interfaces
Imports PWUtil5
Namespace QuaneVel
Module modGlobalVariables

    Public Const CSUPPORTEDBY As String = "supported by"

    ''' <summary>
    ''' Its Path replaces $(QuaneVelPath) in assembly paths given to LoadObject.
    ''' </summary>
    Public QuaneVelSystemInformation As JALREFEN.Interfaces.IQuaneVelSystemInformation
    ''' <summary>
    ''' Owner window of the frmWindowList dialog.
    ''' </summary>
    Public MainForm As frmMain
    Public StartForm As frmStart
    ''' <summary>
    ''' LoadObject uses the assembly of PWPO's IQuaneVelDescriptor interface as the reference for
    ''' plugin interfaces, and frmWindowList reads PWPO's WindowCollection.
    ''' </summary>
    Public PWPO As clsPWPO
    Public PWPOUiKernel As JALREFEN.Interfaces.IQuaneVelUIKernel
    Public SOLRIREL As JALREFEN.Interfaces.IQuaneVelKernel
    Public SOLRIRELInt As JALREFEN.Intern.Interfaces.IQuaneVelKernelInt
    Public SOLRIRELError As JALREFEN.Interfaces.IQuaneVelErrorHandler
    Public SOLRIRELAction As JALREFEN.Interfaces.IQuaneVelAction
    Public PWUA As JALREFEN.Intern.Interfaces.IQuaneVelUserAuthenticationInt
    Public ProfileCol As clsProfileCollection
    Public ADDINCol As List(Of clsAddinWrapper)
    Public PWDB As JALREFEN.Interfaces.IQuaneVelDatabase
    Public TempFiles As clsTempFile
    ''' <summary>
    ''' frmWindowList passes this to clsControlLanguageHelper to translate its controls.
    ''' </summary>
    Public MainLanguage As clsLanguage
    Public CompanyStr As String = ""

    Public DefaultViewFlag As Boolean = False
    ' Programparameter
    Public ProgramParameterToolbarList As Dictionary(Of String, clsProgramParameter)
    ''' <summary>
    ''' Created without a comparer, so its string keys are matched case-sensitively.
    ''' </summary>
    Public ProgramParameterList As Dictionary(Of String, clsProgramParameter)
    Public ProgramParameterLanguage As clsProgramParameter
    Public ProgramParameterProjectReload As clsProgramParameter
    Public ProgramParameterMemoryManagement As clsProgramParameter
    Public ProgramParameterReloadProjectLayout As clsProgramParameter
    Public ProgramParameterProjectAutoconnect As clsProgramParameter
    Public ProgramParameterOpenDTMWindowMaximized As clsProgramParameter
    Public ProgramParameterShowDTMErrorMessages As clsProgramParameter
    Public ProgramParameterSingleInstance As clsProgramParameter
    Public ProgramParameterShowStartupWizard As clsProgramParameter
    Public ProgramParameterDiagnosisScan As clsProgramParameter
    Public ProgramParameterShowProgressWindow As clsProgramParameterShowProgressWindow
    Public ProgramParameterShowStatusbar As clsProgramParameterShowStatusbar
    Public ProgramParameterShowMenubar As clsProgramParameterShowMenubar

    Public ProgramParameterClassicView As clsProgramParameterClassicView
    Public ProgramParameterUseExternalCatalogScanner As clsProgramParameter
    Public LastProject As String
    Public SandboxMode As Boolean = False
End Module
End Namespace
