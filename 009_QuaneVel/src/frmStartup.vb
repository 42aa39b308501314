' Shows a modal start screen from which the user picks a new project, an existing project, a
' recent file, a template, an add-in or an entry point, and returns the choice as a tagged string.
' OpenDiaolog stores the inputs and shows the dialog, OnLoad fills the link labels and both grids
' from them, and the event handlers write the picked tag into m_SelectedFile. Every tag starts
' with a five-character kind prefix ("New :", "Open:", "File:", "Tpl :", "Addi:", "Epa :")
' followed by its payload. OnClosing saves the startup-wizard checkbox to the program parameter.
Namespace QuaneVel
Public Class frmStartup
    Inherits PWUtil5.frmBaseForm

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Takes the system menu font in regular style, then builds the language helper and applies
        ' it to this form's controls.
        Me.Font = New System.Drawing.Font(SystemInformation.MenuFont, FontStyle.Regular)
        m_Language = New PWUtil5.clsControlLanguageHelper(MainLanguage, Me, Nothing)
        m_Language.Update()
    End Sub
#End Region

#Region "Member"
    Private m_AddinCol As PWUtil5.clsCollection = Nothing
    Private m_EntryPoingCol As PWUtil5.clsCollection = Nothing
    Private m_SelectedFile As String
    Private m_RecentFiles() As String
    Private m_Language As PWUtil5.clsControlLanguageHelper = Nothing
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns whatever m_SelectedFile last held, so a label that got focus or a grid row that got
    ''' selected counts as the choice even if the dialog was closed another way. With no interaction
    ''' the result is the "New :" default.
    ''' </summary>
    Public Function OpenDiaolog(ByVal recentfiles() As String, ByVal addincol As PWUtil5.clsCollection, ByVal epacol As PWUtil5.clsCollection) As String
        m_RecentFiles = recentfiles
        m_AddinCol = addincol
        m_EntryPoingCol = epacol
        m_SelectedFile = "New :"
        ShowDialog(MainForm)
        ' The collections are released after the modal loop ends, so they are only needed while
        ' the dialog is showing.
        m_EntryPoingCol = Nothing
        m_AddinCol = Nothing
        Return m_SelectedFile
    End Function
#End Region

#Region "Form Load"
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        m_Language = New PWUtil5.clsControlLanguageHelper(MainLanguage, Me, Nothing)
        Dim LinkCol As New Collection
        ' A VB Collection is 1-based, so index i maps to lblFile{i}.
        With LinkCol
            .Add(lblFile1)
            .Add(lblFile2)
            .Add(lblFile3)
            .Add(lblFile4)
            .Add(lblFile5)
        End With
        Dim i As Integer
        i = 1
        ' Hides all five labels first, so only slots with a recent file end up visible.
        Do
            Dim lbl As LinkLabel
            lbl = LinkCol.Item(i)
            lbl.Visible = False
            i = i + 1
            If i > 5 Then Exit Do
        Loop

        i = 1
        ' Shows one label per recent entry and stops at the first empty string or after five. The
        ' full path goes into the tooltip and the Tag.
        Do
            Dim strfile As String
            strfile = m_RecentFiles(i)
            If strfile = "" Then Exit Do
            Dim lbl As LinkLabel
            lbl = LinkCol.Item(i)
            lbl.Visible = True
            ToolTip.SetToolTip(lbl, strfile)
            lbl.Tag = "File:" & strfile
            ' For example, a 60-character path displays as the first 30 characters of
            ' clsFile.GetPath's result, then " ... \", then the name from StripPath.
            If Len(strfile) > 40 Then
                strfile = Mid(PWUtil5.clsFile.GetPath(strfile), 1, 30) & " ... \" & PWUtil5.clsFile.StripPath(strfile)
            End If
            lbl.Text = strfile
            i = i + 1
            If i > 5 Then Exit Do
        Loop
        If i <= 5 Then
            Dim lbl As LinkLabel
            lbl = LinkCol.Item(i)
        End If

        lblNewProject.Tag = "New :"
        lblOpenProject.Tag = "Open:"

        Dim strtpl As String
        ' Dir with a pattern returns the first match, each Dir() call returns the next, and ""
        ' ends the list. All .TP6 templates are listed before the .TP5 ones.
        strtpl = Dir(QuaneVelSystemInformation.TemplatePath & "*.TP6", FileAttribute.Normal)
        Do Until strtpl = ""
            Dim row As Integer
            gridTemplate.Rows.Add()
            row = gridTemplate.Rows.Count - 1
            With gridTemplate.Rows(row)
                ' Column 0 is the display name and column 1 the tag that the grid handlers read
                ' back.
                .Item(0) = PWUtil5.clsStringUtil.NextString(PWUtil5.clsFile.StripPath(strtpl), ".")
                .Item(1) = "Tpl :" & QuaneVelSystemInformation.TemplatePath & strtpl
            End With
            gridTemplate.SetCellImage(row, 0, imglstIcons.Images(0))
            strtpl = Dir()
        Loop
        strtpl = Dir(QuaneVelSystemInformation.TemplatePath & "*.TP5", FileAttribute.Normal)
        Do Until strtpl = ""
            Dim row As Integer
            gridTemplate.Rows.Add()
            row = gridTemplate.Rows.Count - 1
            With gridTemplate.Rows(row)
                .Item(0) = PWUtil5.clsStringUtil.NextString(PWUtil5.clsFile.StripPath(strtpl), ".")
                .Item(1) = "Tpl :" & QuaneVelSystemInformation.TemplatePath & strtpl
            End With
            gridTemplate.SetCellImage(row, 0, imglstIcons.Images(0))
            strtpl = Dir()
        Loop

        Dim AddinMenuBase As Integer = m_AddinCol.Count
        i = 1
        Do While i <= AddinMenuBase
            Dim miead As JALREFEN.Classes.QuaneVelMenuItem
            miead = m_AddinCol.Item(i, Nothing)
            gridAddins.Rows.Add()
            Dim row As Integer
            row = gridAddins.Rows.Count - 1
            With gridAddins.Rows(row)
                .Item(0) = miead.Caption
                ' Add-ins are identified by their 1-based position in the collection, while entry
                ' points use their own Id.
                .Item(1) = "Addi:" & i.ToString
            End With
            gridAddins.SetCellImage(row, 0, imglstIcons.Images(1))
            i = i + 1
        Loop
        Dim EntryPointDefBase As Integer = m_EntryPoingCol.Count
        i = 1
        Do While i <= EntryPointDefBase
            Dim desc As clsEntryPointDesc
            desc = m_EntryPoingCol.Item(i, Nothing)
            gridAddins.Rows.Add()
            Dim row As Integer
            row = gridAddins.Rows.Count - 1
            With gridAddins.Rows(row)
                .Item(0) = desc.Name
                .Item(1) = "Epa :" & desc.Id
            End With
            gridAddins.SetCellImage(row, 0, imglstIcons.Images(1))
            i = i + 1
        Loop
        ' CShort(True) is -1 in VB, so multiplying by -1 turns True into 1 and False into 0.
        PWUtil5.clsCheckbox.SetCheckbox(chkStartupWizard, CShort(ProgramParameterShowStartupWizard.Value) * -1)
    End Sub
#End Region

#Region "Event Handler"
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Any nonzero checkbox value becomes True. The parameter is written only when it differs
        ' from the stored value.
        Dim b As Boolean = CBool(CInt(PWUtil5.clsCheckbox.GetCheckbox(chkStartupWizard, 1, 0)) * -1)
        If CBool(ProgramParameterShowStartupWizard.Value) <> b Then
            ProgramParameterShowStartupWizard.Value = b
        End If
        MyBase.OnClosing(e)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        Dim col1 As Color
        Dim col2 As Color
        col1 = Me.BackColor
        col2 = Color.White
        ' The rectangle is grown by one pixel on each side. At 90 degrees the fill runs from white
        ' at the top to BackColor at the bottom.
        Dim rect As New Rectangle(0, 0, Me.Width, Me.Height)
        rect.Inflate(1, 1)
        Dim angle As Single = 90
        ' Skips painting when the rectangle has no area, since the gradient brush needs a
        ' non-empty rectangle.
        If rect.Width > 0 And rect.Height > 0 Then
            Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(rect, col2, col1, angle)
                pevent.Graphics.FillRectangle(brush, rect)
            End Using
        End If
    End Sub

    Private Sub lblFile_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblNewProject.LinkClicked, lblOpenProject.LinkClicked, lblFile1.LinkClicked, lblFile2.LinkClicked, lblFile3.LinkClicked, lblFile4.LinkClicked, lblFile5.LinkClicked
        Dim lbl As LinkLabel
        lbl = sender
        m_SelectedFile = CStr(lbl.Tag)
        ' Setting DialogResult on a modal form closes it, which ends ShowDialog in OpenDiaolog.
        DialogResult = DialogResult.OK
    End Sub
    Private Sub lblFile_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNewProject.GotFocus, lblOpenProject.GotFocus, lblFile1.GotFocus, lblFile2.GotFocus, lblFile3.GotFocus, lblFile4.GotFocus, lblFile5.GotFocus
        Dim lbl As LinkLabel
        lbl = sender
        ' Focus only records the tag without closing, so it becomes the result if the dialog
        ' closes some other way.
        m_SelectedFile = CStr(lbl.Tag)
    End Sub
    Private Sub grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridTemplate.MouseDown, gridAddins.MouseDown
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        grid = sender
        Dim row As Integer
        ' A mouse-down on a row takes its column-1 tag and closes immediately, unlike
        ' RowColChange, which only records the selection.
        row = grid.HitTest(e.X, e.Y).Row
        If row >= 0 And row <= grid.Rows.Count Then
            With grid.Rows(row)
                m_SelectedFile = CStr(.Item(1))
                DialogResult = DialogResult.OK
            End With
        End If
    End Sub
    Private Sub grid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridTemplate.RowColChange, gridAddins.RowColChange
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        grid = sender
        Dim row As Integer
        row = grid.RowSel
        If row >= 0 And row <= grid.Rows.Count Then
            With grid.Rows(row)
                m_SelectedFile = CStr(.Item(1))
            End With
        End If
    End Sub
#End Region

End Class

End Namespace
