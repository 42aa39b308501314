' Plain data holder for one tool strip's layout: name, alignment, row, position and visibility.
Namespace QuaneVel

Friend Class clsProfileToolStrip
    Public UniqueName As String
    Public Alignment As System.Windows.Forms.TabAlignment
    Public Row As Integer
    Public Position As Integer
    Public Visibility As Boolean
End Class
End Namespace
