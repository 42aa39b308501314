Imports PWUtil5

Namespace QuaneVel
''' <summary>
''' Profile dialog of the Project menu: add or modify a profile (type a new name or pick one), load
''' a profile, or rename and delete profiles. The default profile is not listed.
''' </summary>
Friend Class frmProfile
    Inherits PWUtil5.frmBaseForm

    ''' <summary>
    ''' Chosen once in the constructor, it sets the title and which buttons show, and btOK_Click
    ''' checks it to decide whether OK may close the dialog.
    ''' </summary>
    Private m_Type As ProfileDialogType
    Private m_Language As clsControlLanguageHelper
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach the handlers to these controls.
    ''' </summary>
    Private WithEvents lstProfiles As New ListBox
    Private WithEvents txtName As New TextBox
    Private WithEvents btOK As New Button
    Private WithEvents btCancel As New Button
    Private WithEvents btRename As New Button
    Private WithEvents btDelete As New Button

    Public Sub New(ByVal typ As ProfileDialogType)
        MyBase.New()
        m_Type = typ
        Name = "frmProfile"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 260)
        Font = New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont, FontStyle.Regular)

        txtName.Name = "txtName"
        txtName.SetBounds(8, 8, 250, 22)
        lstProfiles.Name = "lstProfiles"
        lstProfiles.SetBounds(8, 36, 250, 214)
        btOK.Name = "btOK"
        btOK.SetBounds(270, 8, 80, 26)
        btOK.Text = "OK"
        btCancel.Name = "btCancel"
        btCancel.SetBounds(270, 40, 80, 26)
        btCancel.Text = "Abbrechen"
        ' Cancel closes the modal dialog by itself, but btOK has no DialogResult, so only
        ' btOK_Click decides whether OK closes it.
        btCancel.DialogResult = DialogResult.Cancel
        btRename.Name = "btRename"
        btRename.SetBounds(270, 90, 80, 26)
        btRename.Text = "&Umbenennen"
        btDelete.Name = "btDelete"
        btDelete.SetBounds(270, 122, 80, 26)
        btDelete.Text = "&Löschen"
        Controls.AddRange(New Control() {txtName, lstProfiles, btOK, btCancel, btRename, btDelete})
        ' Enter goes through btOK_Click, so the same checks apply to keyboard confirmation.
        AcceptButton = btOK
        CancelButton = btCancel

        Select Case m_Type
            Case ProfileDialogType.prfdAddModify
                Text = "Profil hinzufügen/ändern"
                btRename.Visible = False
                btDelete.Visible = False
            Case ProfileDialogType.prfdLoad
                Text = "Profil laden"
                ' In load mode the name can only come from a list selection, through
                ' lstProfiles_SelectedIndexChanged.
                txtName.ReadOnly = True
                btRename.Visible = False
                btDelete.Visible = False
            Case ProfileDialogType.prfdRenameDelete
                Text = "Profil umbenennen/löschen"
                ' In this mode btOK_Click sets OK without checks, so closing returns True from
                ' ShowProfileDialog whenever the text box holds a name.
                btOK.Text = "Schließen"
        End Select
        ' The list is filled once here and again only after a rename or delete.
        FillList()

        m_Language = New clsControlLanguageHelper(MainLanguage, Me, Nothing)
        m_Language.Update()
    End Sub

    ''' <summary>
    ''' Shows the dialog; returns True and the chosen name when it is closed with OK and a name.
    ''' </summary>
    Public Function ShowProfileDialog(ByRef profilename As String) As Boolean
        ' Cancel, or OK with a blank or whitespace-only name, returns False and leaves profilename
        ' unchanged; "  A " is returned as "A".
        If ShowDialog(MainForm) = DialogResult.OK AndAlso txtName.Text.Trim <> "" Then
            profilename = txtName.Text.Trim
            Return True
        End If
        Return False
    End Function

    Private Sub FillList()
        lstProfiles.Items.Clear()
        ' ProfileCol is indexed from 1 to Count.
        For i As Integer = 1 To CInt(ProfileCol.Count)
            Dim name As String = ProfileCol.Item(i).Name
            ' Skipping the default profile here means it can never be selected or double-clicked
            ' in the list.
            If Not clsProfileCollection.IsDefaultProfile(name) Then lstProfiles.Items.Add(name)
        Next
    End Sub

    Private Sub lstProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProfiles.SelectedIndexChanged
        ' When FillList clears the items, SelectedItem becomes Nothing, and the typed or renamed
        ' text stays in the box.
        If lstProfiles.SelectedItem IsNot Nothing Then txtName.Text = CStr(lstProfiles.SelectedItem)
    End Sub

    Private Sub lstProfiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProfiles.DoubleClick
        ' Double-click confirms like OK, except in rename/delete mode, where OK would close the
        ' dialog.
        If m_Type <> ProfileDialogType.prfdRenameDelete AndAlso lstProfiles.SelectedItem IsNot Nothing Then btOK.PerformClick()
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        ' Load needs an existing profile; ProfileCol.Item returns Nothing for an unknown name, and
        ' the dialog then stays open.
        If m_Type = ProfileDialogType.prfdLoad AndAlso ProfileCol.Item(txtName.Text.Trim) Is Nothing Then Exit Sub
        ' Add/modify accepts any name, new or existing, except the default profile's.
        If m_Type = ProfileDialogType.prfdAddModify AndAlso clsProfileCollection.IsDefaultProfile(txtName.Text.Trim) Then Exit Sub
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btRename.Click
        Dim newname As String = txtName.Text.Trim
        ' The selected entry is the old name and the text box the new one.
        If lstProfiles.SelectedItem Is Nothing OrElse newname = "" Then Exit Sub
        ' A rename onto an existing or default name is refused; for example, renaming "A" to "B"
        ' while "B" exists does nothing.
        If ProfileCol.Item(newname) IsNot Nothing OrElse clsProfileCollection.IsDefaultProfile(newname) Then Exit Sub
        ' On success the list is rebuilt and its selection cleared, while the box keeps the new
        ' name.
        If ProfileCol.Rename(CStr(lstProfiles.SelectedItem), newname) Then FillList()
    End Sub

    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete.Click
        If lstProfiles.SelectedItem Is Nothing Then Exit Sub
        If ProfileCol.Remove(CStr(lstProfiles.SelectedItem)) Then
            ' Clearing the box stops ShowProfileDialog from returning the deleted name.
            txtName.Text = ""
            FillList()
        End If
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Setting the field to Nothing makes a second Dispose call skip the helper.
        If disposing AndAlso m_Language IsNot Nothing Then
            m_Language.Dispose()
            m_Language = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
