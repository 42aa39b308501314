Imports PWUtil5
Imports JALREFEN.Interfaces
Imports System.IO

Namespace QuaneVel
''' <summary>
''' class for logging runtime events to file
''' </summary>
Public Class clsFileLogging
    Inherits PWUtil5.clsPWBase


    ''' <summary>
    ''' lock the objekt
    ''' </summary>
    Private m_LockObject As New Object
    ''' <summary>
    ''' instance of the logging-object
    ''' </summary>
    Private m_Log As IQuaneVelLog = Nothing
    ''' <summary>
    ''' filename of the logfile
    ''' </summary>
    Private m_Filename As String = ""
    ''' <summary>
    ''' print the string into the logfile with timestamp
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining Or _
    Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Private Sub PrintLog(ByRef text As String)

        ' Failures are swallowed, so a write error loses only that line.
        Try
            ' FreeFile and FileOpen stay inside the lock so two threads cannot get the same file
            ' number. The file is closed again after every line.
            SyncLock m_LockObject
                Dim nr As Integer
                nr = FreeFile()
                FileOpen(nr, m_Filename, OpenMode.Append)
                ' The timestamp uses local time and a 24-hour clock.
                PrintLine(nr, Format(Now, "yyyy-MM-dd HH:mm:ss") & ": " & text)
                FileClose(nr)
            End SyncLock
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' interface to identify the QuaneVel-component
    ''' </summary>
    Protected Overrides ReadOnly Property IQuaneVelDescriptor_id() As String
        Get
            IQuaneVelDescriptor_id = "{534F8A86-459D-4d24-BD9D-C498288590A1}"
        End Get
    End Property
    ''' <summary>
    ''' interface to identify the QuaneVel-component
    ''' </summary>
    Protected Overrides ReadOnly Property IQuaneVelDescriptor_ObjectTyp() As JALREFEN.Enumerations.QuaneVelEnumObjectTyp
        Get
            IQuaneVelDescriptor_ObjectTyp = JALREFEN.Enumerations.QuaneVelEnumObjectTyp.ID_OTHERS
        End Get
    End Property
    ''' <summary>
    ''' event handler for logging-events
    ''' </summary>
    Private Sub Event_Add(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventLogDescriptorArgs)

        Dim desc As JALREFEN.Classes.QuaneVelLogDescriptor
        Dim prefix As String
        Dim txtlen As Long
        desc = e.Log
        If desc Is Nothing Then Exit Sub

        On Error Resume Next

            Dim remain As String
            Dim samplen As Integer
            Dim text As String

            'build prefix
            prefix = TypeName(desc.Source) & ": "
            ' Each line of a multi-line description is written separately. The first gets
            ' "TypeName: ", later ones the same number of spaces, e.g. a source of type clsX gives
            ' "clsX: a" and then six spaces and "b".
            txtlen = Len(desc.Description)
            remain = desc.Description
            text = ""
            samplen = 0

            text = ""
            samplen = 0

            Do
                'regard CrLF
                text = clsStringUtil.NextString(remain, vbCrLf)
                If text <> "" Then
                    'generate full line
                    text = prefix & text

                    'print logging-info
                    Call PrintLog(text)

                    'next lines starts without prefix
                    samplen = 0
                    text = ""
                    prefix = Space(Len(prefix))
                ElseIf remain = "" Then
                    ' The loop ends once the whole description has been read; blank lines are skipped.
                    Exit Do
                End If
            Loop
            If samplen > 0 Then 'empty last line
                'generate full line
                text = prefix & text

                'print logging-info
                Call PrintLog(text)
            End If


    End Sub
    ''' <summary>
    ''' initialise the class
    ''' </summary>
    ''' <param name="log">the logging-object of QuaneVel</param>
    ''' <param name="filename">the full path for the nex logfile</param>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining Or _
    Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
     Public Sub New(ByVal log As IQuaneVelLog, ByVal filename As String)

        MyBase.New()

        Dim nr As Integer

        ' Without a name the log goes to QUANEVEL.LOG in the startup folder.
        If String.IsNullOrEmpty(filename) Then
            filename = Path.Combine(Application.StartupPath, "QUANEVEL.LOG")
        End If

        'try to create the logfile, if it not exist
        Try
            nr = FreeFile()
            ' Output mode truncates, so each start begins with an empty log. It also checks that
            ' the file can be written.
            FileOpen(nr, filename, OpenMode.Output)
            FileClose(nr)
        Catch ex As Exception
            filename = ""
        End Try

        'see, if file was created / exists / access given
        If filename <> "" Then
            ' When the file could not be created, no handler is added and nothing is logged.
            m_Filename = filename
            'print the QuaneVel-Version into the logfile
            Try
                ' A failure while writing the version header is ignored and logging still starts.
                Dim ver As modVersion.QuaneVelVersion
                ver = New modVersion.QuaneVelVersion
                Call modVersion.LoadVersion(ver, "")
                Dim text As String
                text = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ver.version & " " & ver.typ & " " & clsStringUtil.NextString(ver.patch, vbCrLf) & " Version 6.1.0.15"
                Call PrintLog(text)
            Catch ex As Exception
                'otherwise, the logfile will not be filled-up
            End Try

            'install event handler
            m_Log = log
            AddHandler m_Log.LogEvent, AddressOf Event_Add
        End If

    End Sub

    ''' <summary>
    ''' clean up and remove all resources
    ''' </summary>
    Protected Overrides Function Dispose(ByVal disposing As Boolean) As Boolean
        ' The handler is removed only when disposing, while m_Log is cleared either way.
        If disposing Then
            Try
                If Not m_Log Is Nothing Then
                    'remove event handler
                    RemoveHandler m_Log.LogEvent, AddressOf Event_Add
                End If
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End If
        m_Log = Nothing
        Return True
    End Function

End Class
End Namespace
