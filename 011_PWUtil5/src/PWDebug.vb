' Routes diagnostic messages to up to three sinks: log4net (when its config file sits beside the
' calling assembly), a COM tracer that is created only if its window exists, and the host log and
' error handler taken from the kernel. Initialize must run before anything reaches the host sinks.
' Terminate drops them and re-arms Initialize. The calling method is found through StackFrame(1),
' and its reflected type's full name selects a descriptor registered by AddDescriptorType, falling
' back to a general descriptor. TraceIn and TraceOut share m_StackDepth to indent tracer output,
' and a timer writes the observed action list to an outbound named pipe whenever its change
' counter moves.
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.IO.Pipes
Imports System.IO
Imports System.Text
Imports System.Collections.ObjectModel

Public Module PWDebug
    ''' <summary>
    ''' In log4net, PROT_ERROR maps to Error, PROT_INFO to Info and any other value to Debug. In the
    ''' host log, PROT_TRACE maps to trace and any other non-error value to debug.
    ''' </summary>
    Public Const PROT_INFO = 0
    Public Const PROT_ERROR = 1
    Public Const PROT_TRACE = 2
    '*********************Funktion-deklarieren*********************
    Private Declare Auto Function FindWindow Lib "user32" (ByVal lpClassName As Integer, ByVal lpWindowName As String) As Integer

    ''' <summary>
    ''' Late-bound COM tracer; stays Nothing unless the tracer window was found, and is set back to
    ''' Nothing after its first failed call.
    ''' </summary>
    Private m_TracObj As Object = Nothing
    Private m_Initialized As Boolean = False
    Private m_Name As String
    ''' <summary>
    ''' Nesting depth raised by TraceIn/TraceFdtIn and lowered by TraceOut/TraceFdtOut, clamped at
    ''' zero; used as that many leading spaces in tracer output.
    ''' </summary>
    Private m_StackDepth As Integer = 0
    Private m_DebugClass As clsDebug = Nothing
    ''' <summary>
    ''' Gates only the tracer and the host log; log4net output depends solely on m_Log4NetFlag.
    ''' </summary>
    Private m_DebugActive As Boolean = False
    Private m_PWLog As IQuaneVelLog = Nothing ' Handle auf QuaneVel Log 
    Private m_PWError As IQuaneVelErrorHandler = Nothing ' Handle auf QuaneVelErrorHandling
    ''' <summary>
    ''' Keyed by Type.FullName; entries are reference counted, so every AddDescriptor call needs a
    ''' matching RemoveDescriptor call.
    ''' </summary>
    Private m_DescriptorList As New Dictionary(Of String, clsTraceObject)
    Private m_Log4Net As log4net.ILog = Nothing
    Private m_Log4NetFlag As Boolean = False
    ''' <summary>
    ''' Last ChangeCount the pipe timer sent; starts at 0, so the first tick writes only if the
    ''' counter has already moved.
    ''' </summary>
    Private m_LastAsyncChangeCount As Integer
    Private m_Pipe As NamedPipeClientStream = Nothing
    Private m_PipeTimer As System.Threading.Timer = Nothing


    ''' <summary>
    ''' Resolves the descriptor for the type that reflects meth; unregistered types get the general
    ''' descriptor, which is Nothing after Terminate.
    ''' </summary>
    Private Function GetDescriptor(ByVal meth As System.Reflection.MethodBase) As IQuaneVelDescriptor
        Dim aDescriptor As IQuaneVelDescriptor = Nothing

        Dim aobj As clsTraceObject = Nothing
        ' Locked because registration and logging can run on different threads at the same time.
        SyncLock m_DescriptorList
            m_DescriptorList.TryGetValue(meth.ReflectedType.FullName, aobj)
        End SyncLock
        If aobj Is Nothing Then
            aDescriptor = m_DebugClass
        Else
            aDescriptor = aobj.Descriptor
        End If
        Return aDescriptor
    End Function

    ''' <summary>
    ''' Runs on a thread-pool thread every 500 ms while the pipe is connected.
    ''' </summary>
    Private Sub PipeTimerCallback(state As Object)

        Try

            ' Skips the write when the action list has not changed since the last tick.
            If m_LastAsyncChangeCount <> AsyncResultFactory.ChangeCount Then
                Dim i As Integer = 0
                Dim aActionList As ReadOnlyCollection(Of ActionParameterObserveItem) = AsyncResultFactory.ActionList
                m_LastAsyncChangeCount = AsyncResultFactory.ChangeCount
                ' Builds the JSON-like text by hand: "Item" holds the CSV header, then Item0,
                ' Item1… hold one row each; two actions give the keys Item, Item0 and Item1.
                Dim strresult As String = "{" + vbCrLf + """PWLogType"":""ActionList"""
                strresult += "," + vbCrLf + """Item"":""" + ActionParameterObserveItem.GetCSVHeader() + """"

                For Each item As ActionParameterObserveItem In aActionList
                    strresult += "," + vbCrLf + """Item" + i.ToString + """:""" + item.ToCSVString + """"
                    i += 1
                Next
                strresult = strresult + vbCrLf + "}"

                Dim data As Byte() = ASCIIEncoding.ASCII.GetBytes(strresult)

                m_Pipe.Write(data, 0, data.Length)
            End If
        Catch ex As Exception
            ' Any failure disposes the timer and pipe, so streaming stops until Terminate and
            ' Initialize run again.
            ShowData(PROT_ERROR, "Pipe Exception: " + ex.Message)
            Try
                m_PipeTimer.Dispose()
                m_Pipe.Close()
                m_Pipe.Dispose()
            Catch
            End Try

        End Try
    End Sub

    ''' <summary>
    ''' Registers the runtime type of desc together with each of its base types.
    ''' </summary>
    Public Sub AddDescriptorObject(ByVal desc As Object)
        AddDescriptorType(desc.GetType)
    End Sub

    ''' <summary>
    ''' Walks from type up through BaseType until Nothing. Each new name gets a fresh trace object;
    ''' a name already present only has its count raised.
    ''' </summary>
    Public Sub AddDescriptorType(ByVal type As Object)
        SyncLock m_DescriptorList
            Do While Not (type Is Nothing)
                Dim name As String = type.FullName
                If Not m_DescriptorList.ContainsKey(name) Then
                    m_DescriptorList.Add(name, New clsTraceObject(New clsDebug(clsStringUtil.NextString(type.Namespace, "."))))
                Else
                    m_DescriptorList(name).IncReferenceCount()
                End If
                type = type.BaseType
            Loop
        End SyncLock
    End Sub


    ''' <summary>
    ''' Runs once it succeeds; a missing or bad config file leaves the flag False, so a later call
    ''' retries. GetCallingAssembly is this assembly when called from Initialize.
    ''' </summary>
    Public Sub InitializeLog4Net()
        If Not m_Log4NetFlag Then
            Dim asm As Reflection.Assembly
            asm = System.Reflection.Assembly.GetCallingAssembly
            Dim configfile As String = IO.Path.Combine(System.IO.Path.GetDirectoryName(asm.Location), "QuaneVel.log4net.conf")
            If IO.File.Exists(configfile) Then
                Try
                    log4net.Config.XmlConfigurator.Configure(New System.IO.FileInfo(configfile))

                    'Create Logger 
                    m_Log4Net = log4net.LogManager.GetLogger("QuaneVel 5.0")

                    'Set result flag to true
                    m_Log4NetFlag = True

                Catch
                    ' A failed configuration leaves log4net off without affecting the other sinks.
                    m_Log4Net = Nothing
                    m_Log4NetFlag = False
                End Try
            End If
        End If

    End Sub

    Public Sub Initialize(ByVal kernel As IQuaneVelKernel)
        ' Repeat calls are no-ops until Terminate clears the flag.
        If m_Initialized Then Exit Sub
        m_Initialized = True


        m_Name = clsStringUtil.NextString(m_Name, ",")
        ' General descriptor that GetDescriptor falls back to for unregistered types.
        m_DebugClass = New clsDebug("QuaneVel General")

        m_PWLog = kernel.Log
        m_PWError = kernel.ErrorHandler


        ' A class-name argument of 0 is passed as a null pointer, so the window is matched by its
        ' title alone.
        Dim N As Integer = 0
        Dim Lw As Integer
        Try
            Lw = FindWindow(N, "FSSOFT Debug Tracer")
        Catch
            ' No user32 outside Windows (Mono): then there is no tracer window.
            Lw = 0
        End Try
        If Lw <> 0 Then
            Try
                ' Late binding; if the COM class cannot be created, tracer output stays off.
                m_TracObj = CreateObject("FSDebugTrace.clsDebugTrace", "")
            Catch
                m_TracObj = Nothing
            End Try
        End If

        Try
            ' Outbound-only client pipe on the local machine; Connect(10) waits at most 10 ms, and
            ' its timeout exception lands in the catch, leaving m_Pipe Nothing.
            m_Pipe = New NamedPipeClientStream(".", "QuaneVel50LogClientPipe", PipeDirection.Out, PipeOptions.Asynchronous)
            m_Pipe.Connect(10)

            If Not m_Pipe.IsConnected Then
                m_Pipe = Nothing
            End If
            If m_Pipe IsNot Nothing Then
                ' First tick after 500 ms, then every 500 ms.
                m_PipeTimer = New System.Threading.Timer(AddressOf PipeTimerCallback, Nothing, 500, 500)
            End If

        Catch ex As Exception
            m_Pipe = Nothing
        End Try
        ' log4net is set up whatever happened with the tracer and the pipe.
        InitializeLog4Net()
    End Sub

    ''' <summary>
    ''' Descriptor registrations, the log4net logger and the tracer object survive Terminate; only
    ''' the host handles, the general descriptor, the timer and the pipe are released.
    ''' </summary>
    Public Sub Terminate()
        m_PWLog = Nothing
        m_PWError = Nothing
        m_DebugClass = Nothing
        m_Initialized = False
        If m_PipeTimer IsNot Nothing Then
            m_PipeTimer.Dispose()
        End If
        If m_Pipe IsNot Nothing Then
            m_Pipe.Close()
            m_Pipe.Dispose()
        End If
    End Sub

    Public Sub RemoveDescriptorObject(ByVal desc As Object)
        RemoveDescriptorType(desc.GetType)
    End Sub

    ''' <summary>
    ''' Mirror of AddDescriptorType; names not registered are ignored, and an entry is removed once
    ''' its count drops to zero or below.
    ''' </summary>
    Public Sub RemoveDescriptorType(ByVal type As System.Type)
        SyncLock m_DescriptorList
            Do While Not (type Is Nothing)
                Dim name As String = type.FullName
                If m_DescriptorList.ContainsKey(name) Then
                    Dim obj As clsTraceObject = m_DescriptorList.Item(name)
                    If obj.DecReferenceCount <= 0 Then
                        m_DescriptorList.Remove(name)
                    End If
                End If
                type = type.BaseType
            Loop
        End SyncLock
    End Sub

    ''' <summary>
    ''' Turns tracer and host-log output on or off; log4net is unaffected.
    ''' </summary>
    Public Sub SetDebugActiveState(ByVal active As Boolean)
        m_DebugActive = active
    End Sub

    ''' <summary>
    ''' Attributes the message to the method that called this overload, via its descriptor.
    ''' </summary>
    Public Sub ShowData(ByVal typ As Integer, ByVal datastr As String)
        If (m_DebugActive Or m_Log4NetFlag) Then
            Dim stack As New StackFrame(1)
            Dim meth As System.Reflection.MethodBase = stack.GetMethod()
            ShowData(GetDescriptor(meth), Nothing, typ, datastr)
        End If
    End Sub

    Public Sub ShowData(ByVal src As IQuaneVelDescriptor, ByVal typ As Integer, ByVal datastr As String)
        If (m_DebugActive Or m_Log4NetFlag) Then
            ShowData(src, Nothing, typ, datastr)
        End If
    End Sub

    ''' <summary>
    ''' Not gated itself: it writes to log4net when that flag is set, and to the tracer and host log
    ''' when debugging is active. Thread id 7 turns "text" into "&lt;7&gt; text".
    ''' </summary>
    Public Sub ShowData(ByVal src As IQuaneVelDescriptor, ByVal dst As IQuaneVelDescriptor, ByVal typ As Integer, ByVal datastr As String)

        'build data to show with thread id
        datastr = "<" + Thread.CurrentThread.ManagedThreadId.ToString() + "> " + datastr

        'Check if log4net is used for trace
        Try
            If m_Log4NetFlag Then
                'log to log4net
                Select Case typ
                    Case PROT_ERROR
                        m_Log4Net.Error(m_Name & ": " & datastr)
                    Case PROT_INFO
                        m_Log4Net.Info(m_Name & ": " & datastr)
                    Case Else
                        m_Log4Net.Debug(m_Name & ": " & datastr)
                End Select
            End If
        Catch
            'deactivate log4net this way
            m_Log4Net = Nothing
            ' Any log4net error disables it; a later InitializeLog4Net call can turn it back on.
            m_Log4NetFlag = False
        End Try

        If m_DebugActive Then
            Try
                'log to legacy debug tracer
                If Not (m_TracObj Is Nothing) Then m_TracObj.ShowData(m_Name, typ, Space(m_StackDepth) & datastr)
            Catch
                m_TracObj = Nothing
            End Try
            ' Host log types: PROT_ERROR becomes error, PROT_TRACE becomes trace, and any other
            ' value (including PROT_INFO) becomes debug.
            If Not (m_PWLog Is Nothing) Then
                Dim minfo As QuaneVelEnumLogTyp

                Select Case typ
                    Case PROT_ERROR
                        minfo = JALREFEN.Enumerations.QuaneVelEnumLogTyp.ID_LOG_ERROR
                    Case PROT_TRACE
                        minfo = JALREFEN.Enumerations.QuaneVelEnumLogTyp.ID_LOG_TRACE
                    Case Else
                        minfo = JALREFEN.Enumerations.QuaneVelEnumLogTyp.ID_LOG_DEBUG
                End Select

                Try

                    ' Without a source, the method one frame up is used, i.e. whichever method
                    ' invoked this overload directly.
                    If src Is Nothing Then
                        Dim stack As New StackFrame(1)
                        Dim meth As System.Reflection.MethodBase = stack.GetMethod()
                        src = GetDescriptor(meth)
                    End If
                    ' Errors from the host log are swallowed so logging never throws into the
                    ' caller.
                    m_PWLog.BeginAdd(clsGuid.GetGuid(False), src, dst, minfo, datastr, Nothing, Nothing)

                Catch e As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Logs msg as an error, then hands it to the host error handler; with no handler, or if the
    ''' handler throws, a message box shows msg instead, which blocks the calling thread.
    ''' </summary>
    Public Sub ShowError(ByVal src As IQuaneVelDescriptor, ByVal msg As String)
        Try
            Dim handled As Boolean = True
            Dim stack As New StackFrame(1)
            Dim meth As System.Reflection.MethodBase = stack.GetMethod()

            ShowData(src, PROT_ERROR, Space(m_StackDepth) & "ERROR: " & msg)
            If Not (m_PWError Is Nothing) Then
                Try
                    m_PWError.BeginAdd(clsGuid.GetGuid(False), src, msg, Nothing, Nothing)
                Catch e As System.Exception
                    handled = False
                End Try
            Else
                handled = False
            End If
            If Not handled Then
                MsgBox(msg, MsgBoxStyle.Information)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The caller frame is captured here because inside the private overload StackFrame(1) would
    ''' point at this wrapper.
    ''' </summary>
    Public Sub ShowException(ByVal exp As Exception)
        Dim stack As New StackFrame(1)
        ShowException(exp, "", stack.GetMethod)
    End Sub

    Public Sub ShowException(ByVal exp As Exception, ByVal errorpos As String)
        Dim stack As New StackFrame(1)
        ShowException(exp, errorpos, stack.GetMethod)
    End Sub

    ''' <summary>
    ''' Unwraps to the innermost exception. The handler receives caller Type-&gt;Method, the full
    ''' exception text and an optional ERRPOS line (errorpos "step 3" adds "ERRPOS: step 3"); the
    ''' log gets only the inner message.
    ''' </summary>
    Private Sub ShowException(ByVal exp As Exception, ByVal errorpos As String, ByVal meth As System.Reflection.MethodBase)
        Try
            Dim handled As Boolean = True
            Dim msg As String = ""

            'Get INNEREXCEPTION
            Do While Not (exp.InnerException Is Nothing)
                exp = exp.InnerException
            Loop

            msg = "!!!!! Unhandled QuaneVel Exception !!!!" & vbCrLf & vbCrLf & _
                  "METHOD: " & meth.ReflectedType.Name & "->" & meth.Name & vbCrLf & _
                  "ERROR : " & exp.ToString
            If Not String.IsNullOrEmpty(errorpos) Then
                msg &= vbCrLf & "ERRPOS: " & errorpos
            End If
            ShowData(PROT_ERROR, Space(m_StackDepth) & "ERROR: " & exp.Message)
            If Not (m_PWError Is Nothing) Then
                Try
                    m_PWError.BeginAdd(clsGuid.GetGuid(False), GetDescriptor(meth), msg, Nothing, Nothing)
                Catch
                    handled = False
                End Try
            Else
                handled = False
            End If
            If Not handled Then
                MsgBox(msg, MsgBoxStyle.Information)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Logs an error with the caller name and the full exception text; unlike ShowException it
    ''' keeps outer exceptions and never reaches the error handler or a message box.
    ''' </summary>
    Public Sub TraceActionException(ByVal src As IQuaneVelDescriptor, ByVal exp As Exception)
        Try
            Dim handled As Boolean = True
            Dim msg As String = ""

            'insert thread id
            Dim stack As New StackFrame(1)
            Dim meth As System.Reflection.MethodBase = stack.GetMethod()

            msg = "QuaneVel Action Exception" & vbCrLf & _
                  "METHOD: " & meth.ReflectedType.Name & "->" & meth.Name & vbCrLf & _
                  "ERROR : " & exp.ToString
            ShowData(src, PROT_ERROR, msg)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Logs "+FDT-&gt;" plus text toward dest, then deepens indentation; pair it with TraceFdtOut.
    ''' </summary>
    Public Sub TraceFdtIn(ByVal text As String, ByVal dest As IQuaneVelDescriptor)
        If m_DebugActive Or m_Log4NetFlag Then
            Try
                Dim stack As New StackFrame(1)
                Dim meth As System.Reflection.MethodBase = stack.GetMethod()
                ShowData(GetDescriptor(meth), dest, PROT_TRACE, "+FDT->" & text)
                m_StackDepth += 1
            Catch
            End Try
        End If
    End Sub

    Public Sub TraceFdtOut(ByVal text As String, ByVal dest As IQuaneVelDescriptor)
        If m_DebugActive Or m_Log4NetFlag Then
            Try
                Dim stack As New StackFrame(1)
                Dim meth As System.Reflection.MethodBase = stack.GetMethod()
                ShowData(GetDescriptor(meth), dest, PROT_TRACE, "-FDT->" & text)
                m_StackDepth -= 1
                ' Clamp keeps an unmatched Out call from making the depth negative.
                If m_StackDepth < 0 Then m_StackDepth = 0
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Logged by the caller Foo.Bar, this reads "+Foo-&gt;Bar". Depth changes only while some sink
    ''' is active.
    ''' </summary>
    Public Sub TraceIn()
        If m_DebugActive Or m_Log4NetFlag Then
            Try
                Dim stack As New StackFrame(1)
                Dim meth As System.Reflection.MethodBase = stack.GetMethod()
                ShowData(GetDescriptor(meth), PROT_TRACE, "+" & meth.ReflectedType.Name & "->" & meth.Name)
                m_StackDepth += 1
            Catch
            End Try
        End If
    End Sub

    Public Sub TraceOut(Optional ByVal debugtime As clsTimeMeasure = Nothing)
        If m_DebugActive Or m_Log4NetFlag Then
            Try
                Dim stack As New StackFrame(1)
                ' Depth drops before logging, so entry and exit lines share an indent: TraceIn
                ' logs at 2 and raises the depth to 3, and TraceOut lowers it to 2 and then logs.
                m_StackDepth -= 1
                If m_StackDepth < 0 Then m_StackDepth = 0
                Dim meth As System.Reflection.MethodBase = stack.GetMethod()
                Dim tracestring As String = meth.ReflectedType.Name & "->" & meth.Name
                ' Appends the measured time in parentheses, e.g. "-Foo->Bar (…)".
                If Not (debugtime Is Nothing) Then
                    tracestring = tracestring & " (" & debugtime.ToString & ")"
                End If
                ShowData(GetDescriptor(meth), PROT_TRACE, "-" & tracestring)
            Catch
            End Try
        End If
    End Sub

End Module
