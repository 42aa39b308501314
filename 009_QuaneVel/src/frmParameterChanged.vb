#Region "Imports"
Imports System
Imports JALREFEN.QuaneVelIDConstants
Imports System.Windows.Forms
Imports PWUtil5
Imports System.ComponentModel
#End Region ' Imports

Namespace QuaneVel
Partial Public Class frmParameterChanged

#Region "Class Variables"
    'control language helper object for frmParameterChanged
    Private m_Language As clsControlLanguageHelper
#End Region ' Class Variables

#Region "show dialog method"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Shows frmParameterChanged as Modal
    ''' </summary>
    ''' <returns>
    ''' QuaneVelEnumMessageReturn.Yes if user selects yes,
    ''' QuaneVelEnumMessageReturn.No if user selects no,
    ''' QuaneVelEnumMessageReturn.Cancel if user cancels
    ''' </returns>
    ''' -----------------------------------------------------------------------------
    Public Shared Function FactoryShowDialog(ByVal parent As IWin32Window) As JALREFEN.Enumerations.QuaneVelEnumMessageReturn

        ' Any result other than Yes or No returns this default, including Escape (mapped to
        ' btCancel) and closing from the title bar.
        FactoryShowDialog = JALREFEN.Enumerations.QuaneVelEnumMessageReturn.ID_MSGRC_CANCEL

        ' Disposing the form also disposes m_Language through the Dispose override.
        Using TmpForm As New frmParameterChanged()
            Select Case TmpForm.ShowDialog(parent)
                Case DialogResult.Yes
                    Return JALREFEN.Enumerations.QuaneVelEnumMessageReturn.ID_MSGRC_YES
                Case DialogResult.No
                    Return JALREFEN.Enumerations.QuaneVelEnumMessageReturn.ID_MSGRC_NO
            End Select
        End Using


    End Function
#End Region ' shows dialog method

#Region "Constructor"
    ''' <summary>
    ''' Private so that FactoryShowDialog is the only way to create the dialog.
    ''' </summary>
    Private Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region ' Constructor

#Region "Load"
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        MyBase.OnLoad(e)

        m_Language = New clsControlLanguageHelper(MainLanguage, Me, Nothing)

    End Sub
#End Region 'Load

#Region "Form Events"
    Private Sub btHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btHelp.Click
        ' btHelp has no DialogResult, so the dialog stays open while help is shown.
        Help.ShowHelp(Me, QuaneVelSystemInformation.Path & MainLanguage.Helpfile, "PWHandbuch4.htm#pgfId=48015")

    End Sub
#End Region ' Form Events

End Class
End Namespace
