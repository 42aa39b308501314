Namespace ButtonLibrary

    ''' <summary>
    ''' Bar that holds the command buttons of a window. With UseMaxLeftOffset the buttons
    ''' are moved as far right as they fit, in their order from left to right; otherwise they keep
    ''' their own positions.
    ''' </summary>
    Public Class ButtonBar
        Inherits System.Windows.Forms.UserControl

        Private Const CGAP As Integer = 6
        Private m_UseMaxLeftOffset As Boolean = False

        Public Property UseMaxLeftOffset() As Boolean
            Get
                Return m_UseMaxLeftOffset
            End Get
            Set(ByVal value As Boolean)
                m_UseMaxLeftOffset = value
                PerformLayout()
            End Set
        End Property

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If Not m_UseMaxLeftOffset Then Exit Sub

            Dim buttons As New List(Of Control)(Controls.Cast(Of Control)())
            buttons.Sort(Function(a, b) b.Left.CompareTo(a.Left))

            Dim x As Integer = ClientSize.Width
            For Each ctrl As Control In buttons
                x -= CGAP + ctrl.Width
                ctrl.Location = New Point(x, (ClientSize.Height - ctrl.Height) \ 2)
            Next
        End Sub

    End Class

End Namespace
