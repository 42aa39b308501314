' A window whose title starts with the single-instance id receives a message carrying a
' CopyDataStruct and hands the string it holds to PWPO's single-instance callback.
Imports JALREFEN.Interfaces
Namespace QuaneVel
Public Class frmInstanceCommunicationWindow

    Public Sub New(ByVal singleinstancemutexid As String)
        MyBase.New()
        InitializeComponent()

        ' A null or empty id falls back to a fixed id, so the title prefix is never empty.
        If String.IsNullOrEmpty(singleinstancemutexid) Then
            singleinstancemutexid = "{C031DAA7-D778-4758-8D54-D285B6A06DC8}"
        End If

        Me.Text = singleinstancemutexid & Me.Text

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case 74
                Dim cds As CopyDataStruct
                Dim psCopyDataStructure As Object
                ' Reads the structure LParam points to; if that gives Nothing, an empty structure
                ' is used instead.
                psCopyDataStructure = System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, GetType(CopyDataStruct))
                If psCopyDataStructure Is Nothing Then
                    cds = New CopyDataStruct
                Else
                    cds = CType(psCopyDataStructure, CopyDataStruct)
                End If

                ' lpData is read as a null-terminated UTF-16 string.
                Dim path As String = System.Runtime.InteropServices.Marshal.PtrToStringUni(cds.lpData)

                ' BeginInvoke runs the callback on the GUI thread without blocking this handler,
                ' and the Return keeps the message from the base WndProc.
                DirectCast(PWPO, IQuaneVelGUIThreadInvoker).BeginInvoke(New Action(Of String)(AddressOf PWPO.DoOnSingleInstanceActivatedCallback), path)
                Return
        End Select
        MyBase.WndProc(m)
    End Sub
End Class
End Namespace
