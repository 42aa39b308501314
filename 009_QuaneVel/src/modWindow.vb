' Saves and restores form bounds as text under a Windows section of the current user's registry
' path, keyed by the form's type name unless a name is passed. Two formats are in use. The
' screen-position pair writes WxH+X+Y with an optional ;;MAXIMIZED tail. WindowSavePosition,
' WindowRestorePosition and WindowGetRestorePosition write WxH+X+Y;snap or MAXIMIZEDx;snap. Both
' default to the same key name, so a form must be saved and restored with the same pair. Restored
' bounds that fall outside the virtual screen are pulled back inside it before they are applied.
Imports PWUtil5

Imports Microsoft.Win32

Namespace QuaneVel
Module modWindow


''' <summary>
''' Yields width x height + left + top; for example, an 800 by 600 form at (10, 20) gives
''' 800x600+10+20.
''' </summary>
Public Function GetScreenPosition(f As Form) As String
    GetScreenPosition = f.Size.Width.ToString & "x" & f.Size.Height.ToString & "+" & f.Location.X.ToString & "+" & f.Location.Y.ToString
End Function

''' <summary>
''' Reads a value written by WindowSaveScreenPosition and returns True only when a positive width
''' and height were parsed. The form is maximized when nothing is stored, when the size is not
''' positive, or when the entry ends in MAXIMIZED; otherwise it is set to Normal.
''' </summary>
Public Function WindowRestoreScreenPosition(f As Form) As Boolean
    Dim t As String
    Dim normal As Boolean
    Dim w As Short
    Dim h As Short
    Dim X As Short
    Dim Y As Short


    WindowRestoreScreenPosition = False

    normal = True
    t = clsRegistry.GetSettingExt(QuaneVelSystemInformation.CurrentUserRegistryPath, "Windows", TypeName(f), "")
    If t <> "" Then
        ' For 800x600+10+20;;MAXIMIZED, this gives w 800, h 600, X 10 and Y 20, then skips the
        ' empty field and compares MAXIMIZED after ToUpper, so case does not matter.
        w = Val(NextString(t, "x"))
        h = Val(NextString(t, "+"))
        X = Val(NextString(t, "+"))
        Y = Val(NextString(t, ";"))
        NextString(t, ";")
        normal = (NextString(t, ";").ToUpper = "MAXIMIZED")
        If w > 0 And h > 0 Then

            ' The size is cut to the virtual screen first. The window is then shifted back if its
            ' far edge passes the screen edge, or moved onto the near edge if it starts before it;
            ' for example, on a screen starting at X 0 with width 1920, w 800 at X 1500 moves to X
            ' 1120.
            If w > SystemInformation.VirtualScreen.Width Then w = SystemInformation.VirtualScreen.Width
            If h > SystemInformation.VirtualScreen.Height Then h = SystemInformation.VirtualScreen.Height

            If (X + w) > (SystemInformation.VirtualScreen.Width + SystemInformation.VirtualScreen.X) Then
                X = SystemInformation.VirtualScreen.Width + SystemInformation.VirtualScreen.X - w
            Else
                If X < SystemInformation.VirtualScreen.X Then X = SystemInformation.VirtualScreen.X
            End If
            If (Y + h) > (SystemInformation.VirtualScreen.Height + SystemInformation.VirtualScreen.Y) Then
                Y = SystemInformation.VirtualScreen.Height + SystemInformation.VirtualScreen.Y - h
            Else
                If Y < SystemInformation.VirtualScreen.Y Then Y = SystemInformation.VirtualScreen.Y
            End If


            WindowRestoreScreenPosition = True
        End If
        If WindowRestoreScreenPosition Then
            ' Under Resume Next, a setter that throws is skipped and the remaining setters still
            ' run.
            On Error Resume Next
            f.Width = w
            f.Height = h
            f.Left = X
            f.Top = Y
            On Error GoTo 0
        Else
            normal = True
        End If
    End If
    If normal Then
        On Error Resume Next
        f.WindowState = System.Windows.Forms.FormWindowState.Maximized
        On Error GoTo 0
    Else
        On Error Resume Next
        f.WindowState = System.Windows.Forms.FormWindowState.Normal
        On Error GoTo 0
    End If

End Function


''' <summary>
''' A minimized form stores the caller's restorescreenposition unchanged, and a maximized one stores
''' it with ;;MAXIMIZED appended, so in both states the bounds come from the caller; only a normal
''' form writes its current bounds.
''' </summary>
Public Sub WindowSaveScreenPosition(f As Form, restorescreenposition As String)
    Dim str As String

    Select Case f.WindowState
        Case System.Windows.Forms.FormWindowState.Minimized
            str = restorescreenposition
        Case System.Windows.Forms.FormWindowState.Maximized
            str = restorescreenposition & ";;MAXIMIZED"
        Case Else
            str = GetScreenPosition(f)
    End Select

    clsRegistry.SaveSettingExt(QuaneVelSystemInformation.CurrentUserRegistryPath, "Windows", TypeName(f), str)
End Sub

''' <summary>
''' Writes WxH+X+Y;snap or MAXIMIZEDx;snap. A minimized form writes an empty string, which the
''' readers treat as nothing stored. Str puts a leading space before non-negative numbers, hence
''' Trim$, so snapstate 2 gives 800x600+10+20;2.
''' </summary>
Public Sub WindowSavePosition(f As Form, Optional ByRef snapstate As Integer = 0, Optional name As String = "")
    Dim strPos As String
    If f.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
        strPos = "MAXIMIZEDx"
    ElseIf f.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
        strPos = ""
    Else
        Dim w As Short
        Dim h As Short
        Dim X As Short
        Dim Y As Short
        w = f.Width
        h = f.Height
        X = f.Left
        Y = f.Top
        strPos = Format$(w, "0") & "x" & Format$(h, "0") & "+" & Format$(X, "0") & "+" & Format$(Y, "0")
    End If
    If strPos <> "" Then
        strPos = strPos & ";" & Trim$(Str(snapstate))
    End If
    If name = "" Then name = TypeName(f)
    clsRegistry.SaveSettingExt(QuaneVelSystemInformation.CurrentUserRegistryPath, "Windows", name, strPos)
End Sub

''' <summary>
''' Same format as the overload above, but the normal-state bounds come from the passed location and
''' size; the form's WindowState still decides between maximized, minimized and bounds.
''' </summary>
Public Sub WindowSavePosition(f As Form, ByRef location As Point, ByRef size As Size, Optional ByRef snapstate As Integer = 0, Optional name As String = "")
    Dim strPos As String
    If f.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
        strPos = "MAXIMIZEDx"
    ElseIf f.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
        strPos = ""
    Else
        Dim w As Short
        Dim h As Short
        Dim X As Short
        Dim Y As Short
        w = size.Width
        h = size.Height
        X = location.X
        Y = location.Y
        strPos = Format$(w, "0") & "x" & Format$(h, "0") & "+" & Format$(X, "0") & "+" & Format$(Y, "0")
    End If
    If strPos <> "" Then
        strPos = strPos & ";" & Trim$(Str(snapstate))
    End If
    If name = "" Then name = TypeName(f)
    clsRegistry.SaveSettingExt(QuaneVelSystemInformation.CurrentUserRegistryPath, "Windows", name, strPos)
End Sub

''' <summary>
''' Applies a value written by WindowSavePosition and returns whether the trailing snap number is
''' non-zero. defvalues tells whether the first lookup came back empty, so that the fallback lookup
''' or defsetting was used. If nothing is found anywhere, it returns False and leaves the form
''' unchanged.
''' </summary>
Public Function WindowRestorePosition(f As Form, Optional sizeflag As Boolean = True, Optional ByRef defvalues As Boolean = False, Optional name As String = "", Optional defsetting As String = "") As Boolean
    Dim str_tmp As String
    Dim str_part As String
    Dim i_new_size_w As Short
    Dim i_new_size_h As Short
    Dim i_new_start_x As Short
    Dim i_new_start_y As Short
    Dim a_bool_MDI_Chk As Boolean
    Dim a_bool_Maximize_Chk As Boolean
    Dim hkey As RegistryKey
    Dim strKey As String


    hkey = Registry.CurrentUser
    strKey = QuaneVelSystemInformation.CurrentUserRegistryPath
    If name = "" Then name = TypeName(f)
    str_tmp = clsRegistry.GetSettingExt(strKey, "Windows", name, "")
    If str_tmp = "" Then
        str_tmp = CStr(clsRegistry.GetRegValue(hkey, strKey, "Windows", name, ""))
        defvalues = True
        If str_tmp = "" Then str_tmp = defsetting
        If str_tmp = "" Then
            Exit Function
        End If
    Else
        defvalues = False
    End If

    a_bool_Maximize_Chk = False
    ' Any later error jumps to the end label, so the function returns whatever it held at that
    ' point, which is False if the snap value was not yet evaluated.
    On Error GoTo user2err
    str_part = NextString(str_tmp, "x")
    If str_part = "MAXIMIZED" Then
        On Error Resume Next
        f.WindowState = System.Windows.Forms.FormWindowState.Maximized
        On Error GoTo user2err
        a_bool_Maximize_Chk = True
        ' For MAXIMIZEDx;3, the first cut yields MAXIMIZED, this cut drops the empty text before
        ' the semicolon, and str_tmp keeps 3, so the function returns True.
        NextString(str_tmp, ";")
    Else
        i_new_size_w = Val(str_part)
        str_part = NextString(str_tmp, "+")
        i_new_size_h = Val(str_part)
        str_part = NextString(str_tmp, "+")
        i_new_start_x = Val(str_part)
        str_part = NextString(str_tmp, ";")
        i_new_start_y = Val(str_part)
    End If
    ' The IIf reduces to Val(str_tmp) <> 0, so a remaining 0 or empty text gives False.
    WindowRestorePosition = IIf(Val(str_tmp) <> 0, Val(str_tmp) <> 0, False)

    If a_bool_Maximize_Chk = False Then 'Nur prüfen, wenn nicht maximiert

        ' Bounds are checked only when the form is not already maximized and the snap value is
        ' zero; with a non-zero snap value, the stored position is applied unchecked.
        If f.WindowState <> System.Windows.Forms.FormWindowState.Maximized AndAlso WindowRestorePosition = False Then

            On Error Resume Next
            a_bool_MDI_Chk = False
            a_bool_MDI_Chk = f.IsMdiChild
            On Error GoTo user2err


            If a_bool_MDI_Chk Then
                ' When a main form exists and is not minimized, MDI children are kept inside it. A
                ' right edge at or left of 0 sets X to 0, and a top below the main form's height
                ' is moved up by the window height; for example, height 700, h 300 and Y 900 give
                ' Y 400.
                If Not MainForm Is Nothing Then
                    If ((MainForm).WindowState <> System.Windows.Forms.FormWindowState.Minimized) Then
                        If (i_new_start_x + i_new_size_w) <= 0 Then i_new_start_x = 0
                        If i_new_start_y > (MainForm).Height Then
                            i_new_start_y = (MainForm).Height - i_new_size_h
                        Else
                            If i_new_start_y < 0 Then i_new_start_y = 0
                        End If
                    End If
                End If
            Else
                If i_new_size_w > 0 And i_new_size_h > 0 Then

                    If i_new_size_w > SystemInformation.VirtualScreen.Width Then i_new_size_w = SystemInformation.VirtualScreen.Width
                    If i_new_size_h > SystemInformation.VirtualScreen.Height Then i_new_size_h = SystemInformation.VirtualScreen.Height

                    If (i_new_start_x + i_new_size_w) > (SystemInformation.VirtualScreen.Width + SystemInformation.VirtualScreen.X) Then
                        i_new_start_x = SystemInformation.VirtualScreen.Width + SystemInformation.VirtualScreen.X - i_new_size_w
                    Else
                        If i_new_start_x < SystemInformation.VirtualScreen.X Then i_new_start_x = SystemInformation.VirtualScreen.X
                    End If
                    If (i_new_start_y + i_new_size_h) > (SystemInformation.VirtualScreen.Height + SystemInformation.VirtualScreen.Y) Then
                        i_new_start_y = SystemInformation.VirtualScreen.Height + SystemInformation.VirtualScreen.Y - i_new_size_h
                    Else
                        If i_new_start_y < SystemInformation.VirtualScreen.Y Then i_new_start_y = SystemInformation.VirtualScreen.Y
                    End If

                End If
            End If
        End If
        ' With sizeflag False, only the position is applied and the form keeps its current size.
        If sizeflag Then
            f.Width = i_new_size_w
            f.Height = i_new_size_h
        End If
        f.Left = i_new_start_x
        f.Top = i_new_start_y
    End If
    On Error GoTo 0
user2err:

End Function

''' <summary>
''' Reads a WindowSavePosition value without applying it, using the same two lookups but no default
''' string. For maximized entries, snapstate stays 0, location and size are left as passed, and
''' maximized is only ever set to True, so callers need to initialize these values. A parse error
''' returns False.
''' </summary>
Public Function WindowGetRestorePosition(f As Form, ByRef location As Point, ByRef size As Size, ByRef maximized As Boolean, ByRef snapstate As Integer, Optional name As String = "") As Boolean
    Dim str_tmp As String
    Dim str_part As String
    Dim i_new_size_w As Short
    Dim i_new_size_h As Short
    Dim i_new_start_x As Short
    Dim i_new_start_y As Short
    Dim hkey As RegistryKey
    Dim strKey As String

    hkey = Registry.CurrentUser
    strKey = QuaneVelSystemInformation.CurrentUserRegistryPath

    If name = "" Then name = TypeName(f)
    str_tmp = clsRegistry.GetSettingExt(strKey, "Windows", name, "")

    If str_tmp = "" Then
        str_tmp = CStr(clsRegistry.GetRegValue(hkey, strKey, "Windows", name, ""))
    End If

    If str_tmp = "" Then Return False

    snapstate = 0

    On Error GoTo user2err
    str_part = NextString(str_tmp, "x")
    If str_part = "MAXIMIZED" Then
        maximized = True
    Else
        i_new_size_w = Val(str_part)
        str_part = NextString(str_tmp, "+")
        i_new_size_h = Val(str_part)
        str_part = NextString(str_tmp, "+")
        i_new_start_x = Val(str_part)
        str_part = NextString(str_tmp, ";")
        i_new_start_y = Val(str_part)
        snapstate = Val(str_tmp)

        location.X = i_new_start_x
        location.Y = i_new_start_y
        size.Width = i_new_size_w
        size.Height = i_new_size_h
    End If
    On Error GoTo 0
    Return True

user2err:
    Return False

End Function


''' <summary>
''' Joins id, the enum member name of typ and typinfo's ToString with no separator; nothing is added
''' when typinfo is Nothing.
''' </summary>
Public Function BuildUniqueName(id As String, typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, typinfo As Object) As String
    BuildUniqueName = id & typ.ToString
    If Not typinfo Is Nothing Then BuildUniqueName &= typinfo.ToString
End Function


End Module
End Namespace
