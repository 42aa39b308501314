' Turns the begin/end call pairs of a window and a user interface kernel into blocking calls. Each
' method takes a fresh id from clsGuid, starts the call with no callback or state, and waits in
' the matching End method whenever a handle comes back. A QuaneVelExceptionValidCancel from the
' wait is swallowed, so the method returns its default value. Any other exception is rethrown to
' the caller.
Imports JALREFEN.Enumerations
Imports JALREFEN.Exceptions
Imports JALREFEN.Interfaces


''' <summary>
''' Runs asynchronous user interface calls and waits for their results.
''' </summary>
Public Class AsyncActionHelper

    Public Shared Function UnloadWindow(ByVal wnd As IQuaneVelWindow) As Boolean
        Dim ar As IAsyncResult
        Dim invokeid As String
        Dim ret As Boolean = False
        invokeid = clsGuid.GetGuid(False)
        ar = wnd.BeginUnload(invokeid, Nothing, Nothing)
        ' A Nothing handle means the unload was never started, so False is returned without
        ' waiting.
        If ar IsNot Nothing Then
            ret = wnd.EndUnload(ar)
        End If
        Return ret
    End Function

    Public Shared Function ShowModalWindow(ByVal uikernel As IQuaneVelUIKernel, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal windowloadedcallback As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventWindowArgs)) As Boolean
        Dim ar As IAsyncResult
        Dim invokeid As String
        Dim ret As Boolean = False
        invokeid = clsGuid.GetGuid(False)
        ar = uikernel.BeginShowModalWindow(invokeid, src, uityp, typinfo, windowloadedcallback, Nothing, Nothing)
        If ar IsNot Nothing Then
            Try
                ' The modal window counts as shown only when End returns a non-empty string; an
                ' empty string or a cancel leaves False.
                ret = (uikernel.EndShowModalWindow(ar) <> "")
            Catch ex As Exception
                If Not TypeOf ex Is QuaneVelExceptionValidCancel Then
                    Throw ex
                End If
            End Try
        End If
        Return ret
    End Function

    Public Shared Function ShowMessageBox(ByVal uikernel As IQuaneVelUIKernel, ByVal src As IQuaneVelDescriptor, ByVal message As String, ByVal title As String, ByVal msgtyp As QuaneVelEnumMessageTypes) As QuaneVelEnumMessageReturn
        Dim ar As IAsyncResult
        Dim invokeid As String
        ' This keeps the enum's default value when the box is never started or is cancelled.
        Dim ret As QuaneVelEnumMessageReturn = Nothing
        invokeid = clsGuid.GetGuid(False)
        ar = uikernel.BeginShowMessageBox(invokeid, src, message, title, msgtyp, Nothing, Nothing)
        If ar IsNot Nothing Then
            Try
                ret = uikernel.EndShowMessageBox(ar)
            Catch ex As Exception
                If Not TypeOf ex Is QuaneVelExceptionValidCancel Then
                    Throw ex
                End If
            End Try
        End If
        Return ret
    End Function
End Class
