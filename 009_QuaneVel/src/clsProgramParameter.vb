' Defines program settings that each keep a name, a default, a current value and a previous value,
' and can be saved to the registry and written out as an XML fragment. The value type is fixed by
' the default's runtime type. That type decides how text is converted: enum names, YES/NO for
' Boolean in the registry, 1/0 for Boolean in XML. The Value setter handles every change: it
' records the old value, notifies PWPO and raises Changed. Subclasses supply fixed names and
' defaults, and the language and memory-management settings replace the text conversions with
' their own.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports QuaneVel
Imports PWUtil5

Namespace QuaneVel
    Public MustInherit Class clsProgramParameter
        Private Const TT_ENABLED As String = "YES"
        Private Const TT_DISABLED As String = "NO"

        ''' <summary>
        ''' Set once from the default's runtime type, so the default passed to a constructor must
        ''' not be Nothing or GetType throws.
        ''' </summary>
        Private m_DataType As System.Type
        Private m_DefValue As Object
        ''' <summary>
        ''' Filled by the Value setter with the value being replaced, and read back by
        ''' RestoreParameter.
        ''' </summary>
        Private m_LastValue As Object = Nothing
        Private m_Name As String
        Private m_Value As Object
        Private m_RegName As String = ""
        Protected m_XmlElementName As String
        Protected m_XmlAttributeName As String


        Public Sub New(ByVal name As String, ByVal defvalue As Object, ByVal regname As String, ByVal xmlelementname As String, ByVal xmlattributename As String)
            m_Name = name
            m_Value = defvalue
            m_DefValue = defvalue
            m_DataType = m_DefValue.GetType
            ' An empty registry name falls back to the setting name, which the shorter constructor
            ' always uses.
            If regname = "" Then
                m_RegName = name
            Else
                m_RegName = regname
            End If
            m_XmlElementName = xmlelementname
            m_XmlAttributeName = xmlattributename
        End Sub

        Public Sub New(ByVal name As String, ByVal defvalue As Object, ByVal xmlelementname As String, ByVal xmlattributename As String)
            m_Name = name
            m_Value = defvalue
            m_DefValue = defvalue
            m_DataType = m_DefValue.GetType
            m_RegName = name
            m_XmlElementName = xmlelementname
            m_XmlAttributeName = xmlattributename
        End Sub

        Public Event Changed As EventHandler

        Protected Sub OnChanged()
            RaiseEvent Changed(Me, New EventArgs)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property RegName As String
            Get
                Return m_RegName
            End Get
        End Property

        Public ReadOnly Property XmlElementName As String
            Get
                Return m_XmlElementName
            End Get
        End Property

        Public ReadOnly Property XmlAttributeName As String
            Get
                Return m_XmlAttributeName
            End Get
        End Property

        Public Overridable Property Value As Object
            Get
                Return m_Value
            End Get
            Set(ByVal value As Object)
                If Me.Value.GetType IsNot m_DataType Then
                    Throw New ArgumentException
                End If
                ' Only a real change records the old value and sends notifications, so assigning
                ' an equal value does nothing.
                If value <> m_Value Then
                    m_LastValue = m_Value
                    m_Value = value
                    ' PWPO is told first when it exists, then Changed is raised to local
                    ' listeners.
                    If PWPO IsNot Nothing Then
                        PWPO.RaiseSetParameterEvent()
                    End If
                    OnChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text form used when editing: enum member name, YES/NO for Booleans, otherwise a string
        ''' conversion of the value.
        ''' </summary>
        Public Overridable Property ValueFromString As String
            Get
                Dim result As String = ""
                If m_DataType.IsEnum Then
                    result = Value.ToString
                Else
                    If TypeOf m_DefValue Is Boolean Then
                        result = CType(IIf(CBool(Value), TT_ENABLED, TT_DISABLED), String)
                    Else
                        result = CType(Value, String)
                    End If
                End If
                Return result
            End Get
            Set(ByVal value As String)
                If m_DataType.IsEnum Then
                    Try
                        ' Enum.Parse accepts member names or numeric text. A number such as "99"
                        ' that names no member parses but fails IsDefined, so the default is
                        ' stored instead, and text that cannot be parsed also ends up as the
                        ' default.
                        Dim parsed As Object = System.Enum.Parse(m_DataType, value)
                        If Not System.[Enum].IsDefined(m_DataType, parsed) Then
                            parsed = m_DefValue
                        End If
                        Me.Value = parsed
                    Catch
                        Me.Value = m_DefValue
                    End Try
                Else
                    If TypeOf m_DefValue Is Boolean Then
                        ' Booleans are read through Val, so "1" gives True but "YES", which Val
                        ' turns into 0, gives False.
                        If Val(value) = 0 Then
                            Me.Value = False
                        Else
                            Me.Value = True
                        End If
                    Else
                        ' Converts to the default's type code, for example "42" becomes Integer
                        ' 42; text that cannot convert throws out of ChangeType and is not caught
                        ' here.
                        Me.Value = Convert.ChangeType(value, Convert.GetTypeCode(m_DefValue))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Replaces only the default; the data type chosen at construction stays as it was.
        ''' </summary>
        Protected Sub SetDefValue(ByVal defvalue As Object)
            m_DefValue = defvalue
        End Sub

        ''' <summary>
        ''' Registry text: enums by member name, Booleans as YES/NO, other values through a string
        ''' conversion.
        ''' </summary>
        Protected Overridable Function ConvertToRegistryFormat(ByVal value As Object) As String
            Dim regvalue As String = ""
            If m_DataType.IsEnum Then
                regvalue = value.ToString
            Else
                If TypeOf m_DefValue Is Boolean Then
                    regvalue = CType(IIf(CBool(value), TT_ENABLED, TT_DISABLED), String)
                Else
                    regvalue = CType(value, String)
                End If
            End If
            Return regvalue
        End Function

        Protected Overridable Function ConvertFromRegistryFormat(ByVal regvalue As String) As Object
            Dim Result As Object = Nothing
            If m_DataType.IsEnum Then
                Try
                    Result = System.Enum.Parse(m_DataType, regvalue)
                    If Not System.[Enum].IsDefined(m_DataType, Result) Then
                        Result = m_DefValue
                    End If
                Catch
                    Result = m_DefValue
                End Try
            ElseIf TypeOf m_DefValue Is Boolean Then
                ' Booleans accept exactly "YES" or "1", and any other text, including lowercase
                ' "yes", reads as False.
                Result = IIf(regvalue = TT_ENABLED Or regvalue = "1", True, False)
            ElseIf TypeOf m_DefValue Is Integer Then
                ' CInt throws on text that is not numeric, so an Integer setting with a bad
                ' registry entry fails here.
                Result = CInt(regvalue)
            Else
                Result = regvalue
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Boolean values become "1"/"0" rather than the YES/NO registry text; GetXmlFragment
        ''' writes this form.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim result As String
            If m_DataType.IsEnum Then
                result = Value.ToString
            Else
                If TypeOf m_DefValue Is Boolean Then
                    If CBool(Value) = True Then
                        result = "1"
                    Else
                        result = "0"
                    End If
                Else
                    result = CType(Value, String)
                End If
            End If
            Return result
        End Function

        Friend Overridable Sub ReadFromRegistry()
            ' The default is first turned into registry text and passed into the lookup together
            ' with the entry name, so both use the same format.
            Dim reg_value As String = ConvertToRegistryFormat(m_DefValue)
            reg_value = clsRegistry.GetSettingExt(QuaneVelSystemInformation.LocalMachineRegistryPath, "Settings", m_RegName, reg_value)
            ' Assigning through Value means a loaded value that differs from the current one
            ' records the old value and raises the notifications.
            Value = ConvertFromRegistryFormat(reg_value)
        End Sub

        Friend Overridable Sub SaveToRegistry()
            Dim reg_value As String = ConvertToRegistryFormat(Value)
            Call clsRegistry.SaveSettingExt(QuaneVelSystemInformation.LocalMachineRegistryPath, "Settings", m_RegName, reg_value)
        End Sub

        ''' <summary>
        ''' Writes the field directly, so neither PWPO nor Changed is notified and m_LastValue is
        ''' kept. If no change has happened since construction, the default is restored.
        ''' </summary>
        Friend Sub RestoreParameter()
            If (Not m_LastValue Is Nothing) Then
                m_Value = m_LastValue
            Else
                m_Value = m_DefValue
            End If
        End Sub

        Friend Overridable Function GetXmlFragment() As String
            ' For example a true SingleInstance setting gives <SingleInstance
            ' singleInstance="1"/>.
            Return "<" & m_XmlElementName & " " & m_XmlAttributeName & "=""" & Me.ToString & """/>"
        End Function

        Friend Overridable Sub ResetToDefault()
            ' Goes through the Value setter so the reset is recorded and announced like any other
            ' change.
            Value = m_DefValue
        End Sub

    End Class

End Namespace

Namespace QuaneVel
    ''' <summary>
    ''' Stores a language as an index into MainLanguage and keeps it in the registry and XML as the
    ''' language's type text. The default of -1 stands for no index and is resolved when the setting
    ''' is read.
    ''' </summary>
    Friend Class clsProgramParameterLanguage
        Inherits clsProgramParameter

        Public Sub New()
            MyBase.New("Language", -1, "Language", "language")
        End Sub

        ''' <summary>
        ''' Order of resolution: the stored text, otherwise the SETUPLANGUAGE entry under the
        ''' machine path, then an exact match on the UI culture's LCID, then a low-byte match, then
        ''' "ENG", and last index 0.
        ''' </summary>
        Protected Overrides Function ConvertFromRegistryFormat(ByVal regvalue As String) As Object
            Dim Result As Integer = -1
            If String.IsNullOrEmpty(regvalue) Then
                regvalue = CType(clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath, "", "SETUPLANGUAGE", ""), String)
            End If
            If regvalue <> "" AndAlso MainLanguage.SetLanguage(regvalue, False) Then
                Result = MainLanguage.SelectedIndex
            End If
            If Result < 0 Then
                ' The current selection is taken as the starting point, so the LCID searches below
                ' replace it only on a match and the base-language search runs only while it is
                ' still negative.
                Result = MainLanguage.SelectedIndex
                Dim lcid As Integer = System.Globalization.CultureInfo.CurrentUICulture.LCID
                Dim i As Integer

                ' Sprache mit identischer LCID suchen
                For i = 0 To MainLanguage.LanguageCount - 1
                    If lcid = MainLanguage.GetLanguageLcid(i) Then
                        Result = i
                        Exit For
                    End If
                Next
                ' Sprache mit identischer Basissprache suchen
                If Result < 0 Then
                    ' Compares only the low byte, so for example &H0807 and &H0407 both give &H07
                    ' and count as a match.
                    lcid = lcid And &HFF
                    For i = 0 To MainLanguage.LanguageCount - 1
                        If lcid = (MainLanguage.GetLanguageLcid(i) And &HFF) Then
                            Result = i
                            Exit For
                        End If
                    Next
                End If

                ' ansonsten Standardsprache einstellen
                If Result < 0 Then
                    If MainLanguage.SetLanguage("ENG", False) Then
                        Result = MainLanguage.SelectedIndex
                    Else
                        Result = 0
                    End If
                End If
            End If
            ' The resolved index is also selected here, so the active language agrees with the
            ' value returned even when it came from a search.
            MainLanguage.SetLanguage(Result, False)
            Return Result
        End Function

        Protected Overrides Function ConvertToRegistryFormat(ByVal value As Object) As String
            Dim regvalue As String = ""
            ' The language is selected only for a moment to read its type text, then the earlier
            ' selection is put back so saving has no visible effect.
            Dim old As Integer = MainLanguage.SelectedIndex
            If CBool(MainLanguage.SetLanguage(value, False)) Then
                regvalue = MainLanguage.SelectedType
            End If
            MainLanguage.SetLanguage(old, False)
            Return regvalue
        End Function

        Public Overrides Property Value As Object
            Get
                Return MyBase.Value
            End Get
            Set(value As Object)
                ' The language is selected before the base setter runs, so Changed handlers
                ' already see the new selection.
                MainLanguage.SetLanguage(value, False)
                MyBase.Value = value
            End Set
        End Property

        Public Overrides Property ValueFromString As String
            Get
                Return MainLanguage.Type(CType(Me.Value, Int32))
            End Get
            Set(value As String)
                Dim MyValue As Integer = CType(Me.Value, Integer)
                ' Text that matches no type keeps the current index, and the base setter is then
                ' called only when the index really changes.
                For i As Integer = 0 To MainLanguage.LanguageCount - 1
                    If value = MainLanguage.Type(i) Then
                        MyValue = i
                        Exit For
                    End If
                Next i
                If Me.Value <> MyValue Then
                    Me.Value = MyValue
                End If
            End Set
        End Property

        ''' <summary>
        ''' The default is taken from the current MainLanguage selection instead of the stored -1.
        ''' </summary>
        Friend Overrides Sub ResetToDefault()
            Value = MainLanguage.SelectedIndex
        End Sub

        Public Overrides Function ToString() As String
            Return MainLanguage.Type(CLng(Value))
        End Function

        Public Sub UpdateLanguage()
            ' wird von PWPO aus declick oder wenn eine Sprache neu gesetzt wird aufgerufen

            If PWPO.GUIThreadInvoker.InvokeRequired Then
                ' When called off the GUI thread, a call is queued on that thread and this one
                ' returns at once.
                PWPO.GUIThreadInvoker.BeginInvoke(New Action(AddressOf UpdateLanguage))
                Exit Sub
            End If

            MainLanguage.Update()
            DiagnosisInfo.SetLanguage(MainLanguage)

            ' Only the thread running this code, the GUI thread once marshalled, gets the new UI
            ' culture.
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(MainLanguage.SelectedLCID)
        End Sub

    End Class

End Namespace

Namespace QuaneVel
    ''' <summary>
    ''' Boolean setting that is stored in the registry as words instead of YES/NO.
    ''' </summary>
    Friend Class clsProgramParameterMemoryManagement
        Inherits clsProgramParameter  'useDTMMemoryManagement

        Public Sub New()
            MyBase.New("MemoryManagement", True, "UseDTMMemoryManagement", "useDTMMemoryManagement")
        End Sub

        Protected Overrides Function ConvertFromRegistryFormat(ByVal regvalue As String) As Object
            Dim enabled As Boolean
            ' Case is ignored, so "normal" and "Strict" both mean enabled, and empty or unknown
            ' text means disabled.
            Select Case regvalue.ToUpper
                Case "NORMAL", "STRICT"
                    enabled = True
                Case Else
                    enabled = False
            End Select
            Return enabled
        End Function

        Protected Overrides Function ConvertToRegistryFormat(ByVal value As Object) As String
            Dim regvalue As String
            ' Enabled is always written as NORMAL, so a stored STRICT becomes NORMAL the next time
            ' the setting is saved.
            If CBool(value) = True Then
                regvalue = "NORMAL"
            Else
                regvalue = "NONE"
            End If
            Return regvalue
        End Function
    End Class

End Namespace

Namespace QuaneVel
    ''' <summary>
    ''' Boolean setting defaulting to False that uses the base YES/NO registry text and 1/0 XML
    ''' text.
    ''' </summary>
    Friend Class clsProgramParameterOpenDTMWindowMaximized
        Inherits clsProgramParameter   'OpenParameterWindowsMaximized

        Public Sub New()
            MyBase.New("OpenDTMWindowMaximized", False, "OpenParameterWindowsMaximized", "openParameterWindowsMaximized")
        End Sub

    End Class

End Namespace

Namespace QuaneVel
    ''' <summary>
    ''' Boolean setting defaulting to False, stored in the registry under
    ''' AutomaticConnectOnProjectLoad with the base conversions.
    ''' </summary>
    Friend Class clsProgramParameterProjectAutoconnect  'AutomaticConnectOnProjectLoad
        Inherits clsProgramParameter

        Public Sub New()
            MyBase.New("ProjectAutoconnect", False, "AutomaticConnectOnProjectLoad", "automaticConnectOnProjectLoad")
        End Sub

    End Class

End Namespace

Namespace QuaneVel
    ''' <summary>
    ''' Boolean setting defaulting to False, kept in the registry under OpenLastProject.
    ''' </summary>
    Friend Class clsProgramParameterProjectReload
        Inherits clsProgramParameter   'OpenLastProject

        Public Sub New()
            MyBase.New("ProjectReload", False, "OpenLastProject", "openLastProject")
        End Sub

    End Class

End Namespace

Namespace QuaneVel
    ''' <summary>
    ''' Boolean setting defaulting to False, kept in the registry under RestoreProjectLayout.
    ''' </summary>
    Friend Class clsProgramParameterReloadProjectLayout
        Inherits clsProgramParameter   'RestoreProjectLayout

        Public Sub New()
            MyBase.New("ReloadProjectLayout", False, "RestoreProjectLayout", "restoreProjectLayout")
        End Sub

    End Class

End Namespace

Namespace QuaneVel
    ''' <summary>
    ''' Boolean setting defaulting to True, kept in the registry under ShowDialogOnDeviceError.
    ''' </summary>
    Friend Class clsProgramParameterShowDTMErrorMessages
        Inherits clsProgramParameter   'ShowDialogOnDeviceError

        Public Sub New()
            MyBase.New("ShowDTMErrorMessages", True, "ShowDialogOnDeviceError", "showDialogOnDeviceError")
        End Sub
    End Class

End Namespace

Namespace QuaneVel
    ''' <summary>
    ''' Boolean setting defaulting to True, using the same name for the setting and the registry
    ''' entry.
    ''' </summary>
    Friend Class clsProgramParameterSingleInstance
        Inherits clsProgramParameter   'SingleInstance

        Public Sub New()
            MyBase.New("SingleInstance", True, "SingleInstance", "singleInstance")
        End Sub

    End Class

End Namespace
