Imports PWUtil5
Imports JALREFEN
Imports QuaneVel

Namespace QuaneVel
Module MainModule
Private Sub ShowException(ByVal exp As Exception)
  ' Only the innermost exception is shown; the outer wrappers are skipped.
  While exp.InnerException IsNot Nothing
    exp = exp.InnerException
  End While
  MsgBox("!!!!! Unhandled QuaneVel Exception !!!!" & vbCrLf _
  & vbCrLf _
  & "ERROR : " & exp.ToString, MsgBoxStyle.Information)
End Sub

Public Sub Main(args As String())
  Dim hardexit As Boolean = True
  Try
    Dim MainApp As New clsQuaneVelApplication
    If MainApp.Run() Then
      hardexit = MainApp.HardExit
    End If
  Catch exp As Exception
    ShowException(exp)
  End Try
  ' hardexit stays True when Run returns False or throws, so the process is then forced down with
  ' exit code 0 even if foreground threads remain.
  If hardexit Then
    System.Environment.Exit(0)
  end if
End Sub

''' <summary>
''' ermöglicht kurzes abgeben des Threads an OS
''' </summary>
Friend Sub DoEvents()
  ' Static guard: a nested call made while Application.DoEvents is still pumping returns at once
  ' instead of pumping again.
  Static overlap As Boolean = False ' make sure that this function does not get called again before completing its task
  If overlap = False Then
    overlap = True
    Try
      System.Windows.Forms.Application.DoEvents()
    Catch ex As Exception
      'Do nothing
    Finally
      overlap = False
    End Try
  End If
End Sub

End Module
End Namespace
