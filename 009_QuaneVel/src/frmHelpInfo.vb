' Shows a modal vendor information dialog for one QuaneVelVersion record. The shared ShowDialog
' creates the form, and the constructor stores the record and applies font and language. OnLoad
' then fills the company text, vendor icon and help link from that record. Clicking the link
' starts the record's htmlhelplink, and OK closes the form. GetBoundText shortens a string with a
' middle ellipsis so it fits a pixel width.
Imports PWUtil5
Imports PWUtil5.clsRegistry
Imports PWUtil5.clsInifile
Imports PWUtil5.PWDebug

Namespace QuaneVel
Friend Class frmHelpInfo
    Inherits PWUtil5.frmBaseForm

    Private m_Language As PWUtil5.clsControlLanguageHelper

    Public Overloads Shared Sub ShowDialog(ByVal pwver As QuaneVelVersion)
        ' Using disposes the form once the modal dialog, owned by MainForm, closes; the
        ' constructor is private, so this is the only way to open it.
        Using frm As New frmHelpInfo(pwver)
            frm.ShowDialog(MainForm)
        End Using
    End Sub

    Private m_PWVer As QuaneVelVersion

    Private Sub New(ByVal pwver As QuaneVelVersion)
        m_PWVer = pwver
        InitializeComponent()
        Me.Font = New Font(SystemInformation.MenuFont, FontStyle.Regular)
        ' The language helper translates this form's controls to MainLanguage, and Update applies
        ' it before the form is shown.
        m_Language = New PWUtil5.clsControlLanguageHelper(MainLanguage, Me, Nothing)
        m_Language.Update()
    End Sub

    Private Sub btOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btOk.Click
        Me.Close()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            PWDebug.TraceIn()
            Dim MainKey As String = QuaneVelSystemInformation.LocalMachineRegistryPath

            With rtfCompany
                Dim actFont As Font = .SelectionFont
                ' The company name is appended in bold and followed by a blank line, then the
                ' saved font is restored so the contact text appears in the normal style.
                .SelectionFont = New Font(.SelectionFont, FontStyle.Bold)
                .SelectionStart = .TextLength
                .SelectedText = m_PWVer.company & vbCrLf & vbCrLf
                .SelectionFont = actFont
                .SelectionStart = .TextLength
                .SelectedText = m_PWVer.contact
            End With

            ' The icon file name is looked up in ICONS.INI under VENDORICONS by company name; a
            ' missing entry or an image that fails to load leaves imgCompany's existing image.
            Dim iconfile As String = GetSettingIni(QuaneVelSystemInformation.Path & "\ICONS\ICONS.INI", "VENDORICONS", m_PWVer.company, "")
            Dim img As Image = Nothing
            If iconfile <> "" Then
                Try
                    img = Image.FromFile(QuaneVelSystemInformation.Path & "\ICONS\" & iconfile)
                Catch ex As Exception
                End Try
            End If
            If Not (img Is Nothing) Then
                imgCompany.Image = img
            End If

            'link eintragen oder mit htmlhelp gleichsetzen
            If m_PWVer.htmlhelptext <> "" Then
                lblHelpLink.Text = m_PWVer.htmlhelptext
            Else
                lblHelpLink.Text = m_PWVer.htmlhelplink
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try

        ' Base OnLoad runs after the try block, so the Load event still fires when filling the
        ' controls fails.
        MyBase.OnLoad(e)
    End Sub

    Private Function GetBoundText(ByVal text As String, ByVal maxsize As Integer) As String
        Dim g As Graphics = Me.CreateGraphics()
        Dim txt As String = text
        ' Returns text unchanged if it has 8 characters or fewer or already fits. Otherwise it
        ' removes two characters around the middle, e.g. a 10-character string loses indices 4 and
        ' 5, until the text plus " ... " fits within maxsize minus 6 pixels, then inserts the
        ' ellipsis at the middle.
        While text.Length > 8
            Dim sizef As SizeF
            If txt.Length = text.Length Then
                sizef = g.MeasureString(txt, Me.Font)
            Else
                sizef = g.MeasureString(txt.Substring(0, CInt(txt.Length / 2)) & " ... " & txt.Substring(CInt(txt.Length / 2)), Me.Font)
            End If
            If sizef.Width <= (maxsize - 6) Then
                If (txt.Length > 8) And (txt.Length < text.Length) Then
                    txt = txt.Substring(0, CInt(txt.Length / 2)) & " ... " & txt.Substring(CInt(txt.Length / 2))
                End If
                Exit While
            Else
                txt = txt.Substring(0, CInt(txt.Length / 2 - 1)) & txt.Substring(CInt(txt.Length / 2 + 1))
            End If
        End While
        g.Dispose()
        g = Nothing
        Return txt
    End Function

    Private Sub lblHelpLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblHelpLink.LinkClicked
        Try
            PWDebug.TraceIn()
            ' The link always opens htmlhelplink, even when the label shows htmlhelptext.
            Process.Start(m_PWVer.htmlhelplink)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub
End Class
End Namespace
