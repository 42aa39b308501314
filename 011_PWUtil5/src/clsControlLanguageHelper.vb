' Translates the captions of a form or other root control and everything inside it. On
' construction it walks the control tree and records each control's design-time text, tooltip,
' ListView column headers and ComboBox items in a clsCollection keyed by control name. Update then
' walks the tree again and replaces those texts with what clsLanguage returns under the root
' control's name, falling back to the recorded defaults. Recording must come before the first
' Update, since afterwards the controls hold translated text.
Option Explicit On

Public Class clsControlLanguageHelper
    Inherits clsBase

    Private m_Col As New clsCollection
    Private m_Parent As Control
    Private m_Tooltip As ToolTip
    Private m_Name As String
    Private m_Language As clsLanguage

#Region "Private Subs"

    Private Sub SetDefaultValues()
        SaveControlDefault(m_Parent, True)
    End Sub

    Private Sub UpdateControls(parent As Control, Optional force As Boolean = False)
        Dim ctrl As Control
        Dim tc As TabControl, TP As TabPage
        Dim i As Integer

        SetControl(parent)
        ' Only the root (force) and the listed container types are descended into; the recursive
        ' calls pass no force, so children of other control types below the root are not visited.
        If (force) Or (TypeOf parent Is Panel) Or (TypeOf parent Is GroupBox) Or (TypeOf parent Is TabControl) Or (TypeOf parent Is SplitContainer) Or (TypeOf parent Is ButtonLibrary.ButtonBar) Then
            If TypeOf parent Is TabControl Then
                tc = CType(parent, TabControl)
                For i = 0 To tc.TabPages.Count - 1
                    TP = tc.TabPages(i)
                    SetControl(TP)
                    For Each ctrl In TP.Controls
                        UpdateControls(ctrl)
                    Next
                Next i
            Else
                For Each ctrl In parent.Controls
                    UpdateControls(ctrl)
                Next
            End If
        End If

    End Sub

    Private Sub SetControl(ctrl As Control)

        Dim name As String, txt As String, lngText As String
        Dim v As String, n As Integer
        Dim co As ColumnHeader, cmb As ComboBox

        If (TypeOf ctrl.Tag Is String) AndAlso (ctrl.Tag = "NOLANG") Then Exit Sub
        ' A Form inside the tree other than the root is skipped.
        If (TypeOf ctrl Is Form) And Not (ctrl Is m_Parent) Then Exit Sub

        If (TypeOf ctrl Is CheckBox) Or _
        (TypeOf ctrl Is RadioButton) Or _
        (TypeOf ctrl Is GroupBox) Or _
        (TypeOf ctrl Is Label) Or _
        (TypeOf ctrl Is LinkLabel) Or _
        (TypeOf ctrl Is Button) Or _
        (TypeOf ctrl Is ButtonLibrary.CommandButton) Or _
        (TypeOf ctrl Is TabPage) Or _
        (TypeOf ctrl Is Form) Then
            name = ctrl.Name
            txt = CStr(m_Col.Item(name, ""))
            ' With no language file the recorded default is used as is, without asking
            ' clsLanguage.
            If m_Language.File = "" Then
                lngText = txt
            Else
                lngText = GetString(name, txt)
            End If
            ' Stored texts have the form caption|tooltip; the control gets what NextString returns
            ' for the first part, and the tooltip is set from lngText.
            v = clsStringUtil.NextString(lngText, "|")
            ctrl.Text = v
            If m_Tooltip IsNot Nothing Then
                m_Tooltip.SetToolTip(ctrl, lngText)
            End If
        ElseIf TypeOf ctrl Is ListView Then
            For Each co In DirectCast(ctrl, ListView).Columns
                '>Columnheaderkey:  controlname_ColumnHeader
                name = ctrl.Name & "_ColumnHeader" & Trim$(Str$(co.Index))
                txt = CStr(m_Col.Item(name, ""))
                If m_Language.File = "" Then
                    co.Text = txt
                Else
                    co.Text = GetString(name, txt)
                End If
            Next

        ElseIf TypeOf ctrl Is ComboBox Then
            cmb = DirectCast(ctrl, ComboBox)
            For n = 0 To cmb.Items.Count - 1
                '>Key:  controlname & n.ToString
                name = cmb.Name & n.ToString
                ' Entries without a recorded default were added later and keep their item.
                Dim o As Object = m_Col.Item(name, Nothing)
                If o IsNot Nothing Then
                    txt = CStr(o)
                    ' The item is replaced by the looked-up string, so after Update the entry is a
                    ' String whatever type it held before.
                    cmb.Items(n) = GetString(name, txt)
                End If
            Next
        End If

    End Sub

    Private Sub SaveControlDefault(parent As Control, Optional force As Boolean = False)
        Dim ctrl As Control
        Dim tc As TabControl, TP As TabPage
        Dim n As String, i As Integer
        Dim cmb As ComboBox, si As String
        Dim skip As Boolean = False

        ' force disables the NOLANG check; SetDefaultValues passes True and the calls for child
        ' controls below pass it on, so during recording a NOLANG tag on those controls does not
        ' stop them being stored.
        If force = False Then
            If (TypeOf parent.Tag Is String) Then
                If parent.Tag.ToString = "NOLANG" Then skip = True
            End If
        End If
        If skip = False Then
            If (TypeOf parent Is CheckBox) Or _
            (TypeOf parent Is RadioButton) Or _
            (TypeOf parent Is GroupBox) Or _
            (TypeOf parent Is Label) Or _
            (TypeOf parent Is LinkLabel) Or _
            (TypeOf parent Is Button) Or _
            (TypeOf parent Is TabPage) Or _
            (TypeOf parent Is Form) Then
                n = parent.Text
                If m_Tooltip IsNot Nothing Then
                    si = m_Tooltip.GetToolTip(parent)
                    ' The tooltip is appended after a | so that SetControl can later split caption
                    ' and tooltip from the one stored string.
                    If si <> "" Then n &= "|" & si
                End If
                ' clsCollection.Add rejects duplicate keys case-insensitively, so when two
                ' controls share a name only the first one's default is kept.
                m_Col.Add(n, parent.Name)
            ElseIf TypeOf parent Is ListView Then
                For Each co As ColumnHeader In DirectCast(parent, ListView).Columns
                    m_Col.Add(co.Text, parent.Name & "_ColumnHeader" & Trim$(Str$(co.Index)))
                Next

            ElseIf TypeOf parent Is ComboBox Then
                cmb = CType(parent, ComboBox)
                For i = 0 To cmb.Items.Count - 1
                    m_Col.Add(cmb.Items(i), cmb.Name & i.ToString)
                Next
            End If
        End If

        If force = True Or (TypeOf parent Is Panel) Or (TypeOf parent Is GroupBox) Or (TypeOf parent Is TabControl) Or (TypeOf parent Is SplitContainer) Or (TypeOf parent Is ButtonLibrary.ButtonBar) Then
            If TypeOf parent Is TabControl Then
                tc = CType(parent, TabControl)
                For i = 0 To tc.TabPages.Count - 1
                    TP = tc.TabPages(i)
                    SaveControlDefault(TP)
                    For Each ctrl In TP.Controls
                        SaveControlDefault(ctrl, force)
                    Next
                Next i
            Else
                For Each ctrl In parent.Controls
                    SaveControlDefault(ctrl, force)
                Next
            End If
        End If
    End Sub

#End Region

#Region "Public Functions"

    Public Function GetString(name As String, Optional defvalue As String = "") As String

        If m_Language IsNot Nothing Then
            ' m_Name, the root control's name, is passed as the section, so each form's keys are
            ' looked up under its own name.
            GetString = m_Language.GetString(m_Name, name, defvalue)
        Else
            GetString = defvalue
        End If

    End Function

    Public Sub Update()
        If IsDisposed Then Exit Sub
        UpdateControls(m_Parent, True)
    End Sub

#End Region

#Region "Konstruktoren/Destruktor"

    Public Sub New(lng As clsLanguage, frm As Control, Optional tooltip As ToolTip = Nothing)

        m_Parent = frm
        m_Language = lng
        m_Name = frm.Name
        m_Tooltip = tooltip
        ' The defaults must be recorded before Update changes the texts; swapping these two calls
        ' would store translated text as the fallback.
        SetDefaultValues()
        Update()
    End Sub

    Protected Overrides Function Dispose(disposing As Boolean) As Boolean
        m_Col = Nothing
        m_Parent = Nothing
        m_Language = Nothing
        m_Tooltip = Nothing
        Return MyBase.Dispose(disposing)
    End Function

#End Region

End Class
