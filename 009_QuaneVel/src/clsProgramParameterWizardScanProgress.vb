Option Strict On
Option Explicit On

Imports PWUtil5

Namespace QuaneVel


''' <summary>
''' Subclasses like this one take no constructor arguments; each fixes the values it hands to the
''' base class.
''' </summary>
Friend Class clsProgramParameterShowStartupWizard
    Inherits clsProgramParameter

    Public Sub New()
        ' Passes False between the first name and two spellings of that name that differ only in
        ' their first letter.
        MyBase.New("ShowStartupWizard", False, "ShowStartupWizard", "showStartupWizard")
    End Sub
End Class

''' <summary>
''' Unlike the two flag classes, this one passes an Integer rather than a Boolean.
''' </summary>
Friend Class clsProgramParameterDiagnosisScan
    Inherits clsProgramParameter

    Public Sub New()
        ' Passes one more name than the flag parameters, and 120000 as its value.
        MyBase.New("DiagnosisScanTimeout", 120000, "DeviceStateScanTimeout", "DiagnosisScanTimeout", "diagnosisScanTimeout")
    End Sub
End Class

Friend Class clsProgramParameterShowProgressWindow
    Inherits clsProgramParameter

    Public Sub New()
        ' Same shape as the startup wizard flag: a name, False, then that name in two casings.
        MyBase.New("ShowProgressWindow", False, "ShowProgressWindow", "showProgressWindow")
    End Sub
End Class

End Namespace
