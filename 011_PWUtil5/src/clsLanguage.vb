' Keeps the list of available UI languages and the current choice, and notifies registered
' controls when it changes. The constructor scans for INI language description files under the
' system path, stores one LANGUAGE_DESC per valid file keyed by its upper-cased extension, adds a
' built-in default when the default extension is not found, and selects a language. Public indexes
' are 0-based, while m_LangIndex and the collection are 1-based. A selection change with the
' update flag set calls Update, which calls Update on every control registered with Add.
Imports JALREFEN.Interfaces

Public Class clsLanguage
    Inherits clsBase

    ''' <summary>
    ''' One language entry: display name, full path of its description file (empty for the built-in
    ''' default), upper-cased extension used as key and type code, help file and LCID.
    ''' </summary>
    Private Structure LANGUAGE_DESC
        Dim name As String
        Dim file As String
        Dim extension As String
        Dim helpfile As String
        Dim lcid As Integer
    End Structure

    Private Const MAINSECTION As String = "Main"

    Private m_LangCol As clsCollection
    ''' <summary>
    ''' 1-based position in m_LangCol of the current language; 0 until the constructor's SetLanguage
    ''' call.
    ''' </summary>
    Private m_LangIndex As Integer
    Private m_Quanevel As IQuaneVelSystemInformation
    ''' <summary>
    ''' Controls registered with Add, keyed by their ID, that Update notifies.
    ''' </summary>
    Private m_UpdateCol As clsCollection
    Private m_GenerateLangFile As Boolean = False

    ''' <summary>
    ''' defext is compared with upper-cased extensions, so it must be upper case for a scanned file
    ''' to become the selected default.
    ''' </summary>
    Public Sub New(ByVal quanevel As IQuaneVelSystemInformation, ByVal filename As String, ByVal helpfile As String, _
                   Optional ByVal defext As String = "GER", Optional ByVal defname As String = "Deutsch", Optional ByVal lcid As Integer = &H407)
        MyBase.New()

        m_LangCol = New clsCollection
        m_UpdateCol = New clsCollection

        m_Quanevel = quanevel
        InitialiseLanguageSupport(filename, helpfile, defext, defname, lcid)
    End Sub

    ''' <summary>
    ''' Clears the references; afterwards most members check IsDisposed and return empty, zero or
    ''' False.
    ''' </summary>
    Protected Overloads Overrides Function Dispose(ByVal disposing As Boolean) As Boolean

        Me.m_LangCol = Nothing
        Me.m_UpdateCol = Nothing
        Me.m_Quanevel = Nothing

        Return MyBase.Dispose(disposing)
    End Function

    '--------------------------------------------------------
    '	read installed language files
    '--------------------------------------------------------

    Private Sub InitialiseLanguageSupport(ByVal langdesfile As String, ByVal stdhelpfile As String, _
        ByVal defext As String, ByVal defname As String, ByVal lcid As Integer)
        Dim i As Integer
        Dim langidx As Integer
        Dim tempdir As String
        Dim temp As String
        Dim entry As String
        Dim ld As LANGUAGE_DESC

        ' Stays -1 unless a scanned file has the default extension; -1 triggers the built-in
        ' default below.
        langidx = -1

        ' The path is joined to "LANGUAGE" without a separator, so it must end with one: "C:\App\"
        ' gives "C:\App\LANGUAGE". If neither that folder nor the path itself exists, nothing is
        ' scanned.
        Dim path As String = m_Quanevel.Path
        ' look for directory <basedir>\language
        temp = path + "LANGUAGE"

        If Not IO.Directory.Exists(temp) Then
            ' look for directory <basedir>
            temp = path
            If Not IO.Directory.Exists(temp) Then
                temp = ""
            End If
        End If

        i = 0
        If temp <> "" Then
            ' scan for all language description files
            tempdir = Dir(temp + "\" + langdesfile + ".*")
            ' Dir returns bare names matching <langdesfile>.*, and each Dir() call returns the
            ' next one until an empty string ends the loop; each name is made absolute before it
            ' is read.
            Do While tempdir <> ""
                tempdir = temp & "\" & tempdir
                entry = clsInifile.GetSettingIni(tempdir, MAINSECTION, "Language", "")
                ' A file counts only if its Main section has a Language entry and a File entry
                ' equal to its own file name ignoring case, e.g. LANG.ENG must contain
                ' File=lang.eng.
                If entry <> "" Then
                    ' File control
                    If UCase(clsFile.StripPath(tempdir)) = UCase(clsInifile.GetSettingIni(tempdir, MAINSECTION, "File", "")) Then
                        i = i + 1
                        ld.name = entry
                        ld.file = tempdir
                        ld.extension = UCase(clsFile.GetExtension(tempdir))
                        ' LCID is stored as hex text without prefix; "&H" is prepended so Val
                        ' parses it, e.g. "1A" gives 26, and a missing entry gives 0.
                        ld.lcid = Val("&H" & clsInifile.GetSettingIni(tempdir, MAINSECTION, "LCID", "0"))
                        ' A missing Help entry falls back to the help file passed to the
                        ' constructor.
                        ld.helpfile = clsInifile.GetSettingIni(tempdir, MAINSECTION, "Help", stdhelpfile)
                        Me.m_LangCol.Add(ld, ld.extension, Nothing, Nothing)
                        ' i counts accepted files, so i - 1 is this file's 0-based position.
                        If ld.extension = defext Then
                            langidx = i - 1
                        End If
                    End If
                End If
                tempdir = Dir()
            Loop
        End If
        ' No scanned file has the default extension, so a built-in entry without a file is added;
        ' while it is selected GetString returns the caller's defaults.
        If langidx < 0 Then
            i = i + 1
            ld.name = defname
            ld.file = ""
            ld.extension = UCase(defext)
            ld.lcid = lcid
            ld.helpfile = stdhelpfile
            ' langidx 0 below selects collection item 1, so the default is expected at that
            ' position when scanned entries already exist.
            If Me.m_LangCol.Count > 0 Then
                Me.m_LangCol.Add(ld, ld.extension, 1, Nothing)
            Else
                Me.m_LangCol.Add(ld, ld.extension, Nothing, Nothing)
            End If

            langidx = 0
        End If
        ' Selects without notifying; m_UpdateCol is still empty here.
        SetLanguage(langidx, False)

    End Sub

    Public Property GenerateLangFile() As Boolean
        Get
            Return m_GenerateLangFile
        End Get
        Set(ByVal value As Boolean)
            m_GenerateLangFile = value
        End Set
    End Property

    Public ReadOnly Property Helpfile() As String
        '**********************************************************
        '* Beschreibung:     Liefert aktuell gueltige Helpdatei
        '**********************************************************
        Get
            Dim desc As LANGUAGE_DESC
            Dim result As String
            result = ""
            If Not IsDisposed Then
                desc = Me.m_LangCol.Item(Me.m_LangIndex, Nothing)
                result = desc.helpfile
            End If
            Helpfile = result
        End Get
    End Property

    Public ReadOnly Property LanguageCount() As Integer
        '**********************************************************
        '* Beschreibung:     Liefert akt. Anzahl Sprachen
        '**********************************************************
        Get
            LanguageCount = Me.m_LangCol.Count
        End Get
    End Property

    ''' <summary>
    ''' The built-in default has no file, so defvalue is returned; otherwise the current language
    ''' file is read as INI with section and name as key.
    ''' </summary>
    Public Function GetString(ByVal section As String, ByVal name As String, ByVal defvalue As String) As String
        '**********************************************************
        '* Beschreibung:     Liest einen definierten String aus 
        '*                   Sprachstring-Satz
        '*                   
        '* Argumente:        section
        '*                   name
        '*                   defvalue
        '*
        '* Returnwerte:      Inhalt des Eintrags
        '**********************************************************
        If IsDisposed Then
            GetString = defvalue
        ElseIf File = "" Then
            GetString = defvalue
        Else
            GetString = clsInifile.GetSettingIni(File, section, name, defvalue)
        End If
    End Function

    Public Sub Update()
        Dim i As Integer
        Dim ctrl As IPWLanguage
        If IsDisposed Then Exit Sub

        For i = 1 To Me.m_UpdateCol.Count
            ctrl = Me.m_UpdateCol.Item(i, Nothing)
            ctrl.Update()
        Next
    End Sub

    Public Function Add(ByVal obj As IPWLanguage) As Boolean
        Dim res As Boolean
        res = False
        If IsDisposed Then Exit Function
        ' Registers under obj.ID and, only when the collection accepts it, calls Update at once so
        ' the new control reflects the current language.
        res = m_UpdateCol.Add(obj, obj.ID, Nothing, Nothing)
        If res Then obj.Update()
        Add = res
    End Function

    Public Function Remove(ByVal obj As IPWLanguage) As Boolean
        Dim res As Boolean
        res = False
        If IsDisposed Then Exit Function
        res = Me.m_UpdateCol.Remove(obj.ID)
        Remove = res
    End Function

    Public ReadOnly Property [SelectedType]() As String
        '**********************************************************
        '* Beschreibung:     Liefert Typkuerzel akt. Language
        '**********************************************************
        Get
            Dim desc As LANGUAGE_DESC
            Dim result As String
            result = ""
            If Not IsDisposed Then
                desc = Me.m_LangCol.Item(Me.m_LangIndex, Nothing)
                result = desc.extension
            End If
            [SelectedType] = result
        End Get
    End Property

    Public ReadOnly Property [SelectedLCID]() As Integer
        '**********************************************************
        '* Beschreibung:     Liefert LCID akt. Language
        '**********************************************************
        Get
            Dim desc As LANGUAGE_DESC
            Dim result As Integer
            result = 0
            If Not IsDisposed Then
                desc = Me.m_LangCol.Item(Me.m_LangIndex, Nothing)
                result = desc.lcid
            End If
            [SelectedLCID] = result
        End Get
    End Property

    Public ReadOnly Property [SelectedIndex]() As Integer
        '**********************************************************
        '* Beschreibung:     Liefert Index akt. Language
        '**********************************************************
        Get
            ' Converts the 1-based internal position to the 0-based public index.
            [SelectedIndex] = Me.m_LangIndex - 1
        End Get
    End Property

    Public ReadOnly Property [File]() As String
        '**********************************************************
        '* Beschreibung:     Liefert Sprachtabellendatei akt. Language
        '**********************************************************
        Get
            Dim desc As LANGUAGE_DESC
            [File] = ""
            If Not IsDisposed Then
                desc = Me.m_LangCol.Item(Me.m_LangIndex, Nothing)
                [File] = desc.file
            End If
        End Get
    End Property

    Default Public ReadOnly Property [Name](ByVal index As Long) As String
        Get
            Dim desc As LANGUAGE_DESC
            [Name] = ""
            If Not IsDisposed Then
                ' index is 0-based; out-of-range values give an empty name, e.g. with 3 languages
                ' index 3 returns "".
                If index >= 0 And index < Me.m_LangCol.Count Then
                    desc = Me.m_LangCol.Item(index + 1, Nothing)
                    [Name] = desc.name
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property [Type](ByVal index As Long) As String
        Get
            Dim desc As LANGUAGE_DESC
            [Type] = ""
            If Not IsDisposed Then
                If index >= 0 And index < Me.m_LangCol.Count Then
                    desc = Me.m_LangCol.Item(index + 1, Nothing)
                    [Type] = desc.extension
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns True for any valid 0-based index, even one already selected; Update runs only when
    ''' updateflag is set and the selection changed. An invalid index returns False and keeps the
    ''' current language.
    ''' </summary>
    Public Function SetLanguage(ByVal index As Integer, ByVal updateflag As Boolean) As Boolean
        '**********************************************************
        '* Beschreibung:     Setzt die Sprache
        '**********************************************************
        Dim Diff As Boolean = False
        Dim res As Boolean
        res = False
        If Not IsDisposed Then
            If index >= 0 And index < Me.m_LangCol.Count Then
                res = True
                ' Compares in the 1-based form; e.g. index 0 while item 1 is selected gives False.
                Diff = (index + 1) <> Me.m_LangIndex
                Me.m_LangIndex = index + 1
            End If
            If updateflag And Diff Then Update()
        End If
        SetLanguage = res
    End Function

    Public Function GetLanguageLcid(ByVal index As Integer) As Integer
        '**********************************************************
        '* Beschreibung:     Liefert LCID der Language mit Index
        '**********************************************************
        Dim desc As LANGUAGE_DESC
        Dim result As Integer
        result = 0
        If Not IsDisposed Then
            If index >= 0 And index < Me.m_LangCol.Count Then
                desc = Me.m_LangCol.Item(index + 1, Nothing)
                result = desc.lcid
            End If
        End If
        GetLanguageLcid = result
    End Function

    ''' <summary>
    ''' Selects the first entry with this LCID. Unlike the other setters it returns True only when
    ''' the selection changed, so an LCID already selected returns False and triggers no Update.
    ''' </summary>
    Public Function SetLanguageLcid(ByVal lcid As Integer, ByVal updateflag As Boolean) As Boolean
        Dim i As Integer
        Dim res As Boolean
        res = False
        If Not IsDisposed Then
            For i = 1 To Me.m_LangCol.Count
                If lcid = CType(Me.m_LangCol.Item(i, Nothing), LANGUAGE_DESC).lcid Then
                    If Me.m_LangIndex <> i Then
                        Me.m_LangIndex = i
                        res = True
                    End If
                    Exit For
                End If
            Next
            If updateflag And res Then Update()
        End If
        SetLanguageLcid = res
    End Function

    ''' <summary>
    ''' typ is upper-cased to match the stored extensions; the first matching entry is selected and
    ''' True is returned even if it was already current.
    ''' </summary>
    Public Function SetLanguage(ByVal typ As String, ByVal updateflag As Boolean) As Boolean
        '**********************************************************
        '* Beschreibung:     Setzt die Sprache mit Typkuerzel
        '**********************************************************
        Dim i As Integer
        Dim res As Boolean
        Dim Diff As Boolean = False
        res = False
        If Not IsDisposed Then
            typ = UCase(typ)
            For i = 1 To Me.m_LangCol.Count
                If typ = CType(Me.m_LangCol.Item(i, Nothing), LANGUAGE_DESC).extension Then
                    If Me.m_LangIndex <> i Then
                        Me.m_LangIndex = i
                        Diff = True
                    End If
                    res = True
                    Exit For
                End If
            Next
            If updateflag And Diff Then Update()
        End If
        SetLanguage = res
    End Function

End Class
