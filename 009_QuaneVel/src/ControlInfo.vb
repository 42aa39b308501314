' Holds the docking and placement settings of one control for the docking library. A constructor
' sets a starting state, Evaluate then overwrites it from values under HKEY_LOCAL_MACHINE, and
' callers read the public fields and SizableBorder afterwards.
Namespace QuaneVel
''' <summary>
''' contains docking-information
''' </summary>
Friend Class ControlInfo
    ''' <summary>
    ''' Becomes True only when the registry value Resizable is exactly 1.
    ''' </summary>
    Private m_SizableBorder As Boolean = False
    Public IsDockable As Boolean
    Public DockState As Crownwood.DotNetMagic.Docking.State
    Public IsAutoHidden As Boolean
    ''' <summary>
    ''' Height, Width, Left and Top are filled only from Position when Dockable is 1; otherwise they
    ''' keep earlier values, zero after construction.
    ''' </summary>
    Public Height As Integer
    Public Width As Integer
    Public Left As Integer
    Public Top As Integer
    ''' <summary>
    ''' initialse
    ''' </summary>
    Public Sub New(ByVal dockable As Boolean)

        MyBase.New()

        m_SizableBorder = False
        IsDockable = dockable
        DockState = Crownwood.DotNetMagic.Docking.State.DockLeft
        IsAutoHidden = False
    End Sub
    ''' <summary>
    ''' initialse
    ''' </summary>
    Public Sub New(ByVal dockable As Boolean, ByVal state As Crownwood.DotNetMagic.Docking.State)
        MyBase.New()
        m_SizableBorder = False
        IsDockable = dockable
        DockState = state
        IsAutoHidden = False
    End Sub
    ''' <summary>
    ''' load the DotNetMagic-properties from registry
    ''' </summary>
    Public Sub Evaluate(ByVal mainsection As String, ByVal subsection As String)

        Dim valueInt As Integer
        ' Dockable and Resizable default to 0 when missing, and only the value 1 counts as True.
        valueInt = CType(PWUtil5.clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, mainsection, subsection, "Dockable", 0), Integer)
        IsDockable = (valueInt = 1)
        If IsDockable Then
            Dim valueStr As String
            ' Position has the form WxH+L+T;state;autohide. Each NextString call takes the text
            ' before its separator from valueStr, so the default yields 200, 200, 200, 200 and
            ' state 0, leaving no flag, so IsAutoHidden is False.
            valueStr = CType(PWUtil5.clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, mainsection, subsection, "Position", "200x200+200+200;0"), String)
            Dim tempstr As String
            tempstr = PWUtil5.clsStringUtil.NextString(valueStr, "x")
            ' Val gives 0 for text not starting with a number, so a malformed Position gives zeros
            ' instead of an error.
            Width = CType(Val(tempstr), Integer)
            tempstr = PWUtil5.clsStringUtil.NextString(valueStr, "+")
            Height = CType(Val(tempstr), Integer)
            tempstr = PWUtil5.clsStringUtil.NextString(valueStr, "+")
            Left = CType(Val(tempstr), Integer)
            tempstr = PWUtil5.clsStringUtil.NextString(valueStr, ";")
            Top = CType(Val(tempstr), Integer)
            tempstr = PWUtil5.clsStringUtil.NextString(valueStr, ";")
            DockState = CType(Val(tempstr), Crownwood.DotNetMagic.Docking.State)
            IsAutoHidden = valueStr = "1"
        End If

        valueInt = CType(PWUtil5.clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, mainsection, subsection, "Resizable", 0), Integer)
        m_SizableBorder = (valueInt = 1)

    End Sub
    ''' <summary>
    ''' property
    ''' </summary>
    Public ReadOnly Property SizableBorder As Boolean
        Get
            SizableBorder = m_SizableBorder
        End Get
    End Property

End Class
End Namespace
