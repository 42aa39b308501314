' Holds a ToolStrip together with its name, unique name and default text. All four fields are
' read-only and are set once in the constructor.
Imports System.Windows.Forms

Namespace QuaneVel
Public Class clsToolstripDescription

    Public ReadOnly DefText As String = ""

    Public ReadOnly Name As String = ""

    Public ReadOnly Strip As ToolStrip = Nothing

    Public ReadOnly UniqueName As String
   
    Public Sub New(strip As ToolStrip, name As String, uniquename As String, deftext As String)
            
        Me.DefText = deftext
        Me.Name = name
        Me.Strip = strip
        Me.UniqueName = uniquename
    End Sub

End Class
End Namespace
