Imports JALREFEN.Extensions
Imports PWUtil5

Namespace QuaneVel
''' <summary>
''' Basisklasse für QuaneVel Windows Forms
''' </summary>
Public Class frmPWBaseForm
    Inherits PWUtil5.frmBaseForm
    Implements JALREFEN.Interfaces.IQuaneVelDescriptor
    Implements JALREFEN.Interfaces.IQuaneVelInfomation
    Implements JALREFEN.Interfaces.IQuaneVelWindow

#Region "Constructor"
	''' <summary>
	''' Private, so every instance goes through the full constructor, which calls this first to
	''' build the designer controls.
	''' </summary>
	Private Sub New()
		'Windows Forms Designer erforderlich.
		InitializeComponent()
	End Sub
	''' <summary>
	''' Kompletter Consturctor
	''' </summary>
	''' <param name="id">ID für dieses Object</param>
	''' <param name="src">Quelle, bzw. Erzeuger dieses Objects</param>
	''' <param name="typ">Typ des Userinterfaces</param>
	''' <param name="typinfo">Welcher Typ genau, bei Layer-In den HMI Protokoll halter bei Layer-Out Datentypenlayer</param>
	Public Sub New(ByVal id As String, ByVal src As JALREFEN.Interfaces.IQuaneVelDescriptor, ByVal typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, ByVal typinfo As String)
		Me.New()
		mId = id
		' One object serves as both descriptor and info source, and Version, Company, the icons
		' and Name all delegate to it. Dispose disposes it and clears both fields, so these
		' properties throw NullReferenceException after disposal.
		mPWBase = New clsPWBaseCls
		mPWBaseDesc = mPWBase
		mPWBaseInfo = mPWBase
		mSource = src
		mUiTyp = typ
		mUiTypInfo = typinfo

		' Set after InitializeComponent so the system menu font replaces the designer font,
		' keeping the menu font's point size and using regular style.
		Me.Font = New Font(SystemInformation.MenuFont.FontFamily, SystemInformation.MenuFont.SizeInPoints, FontStyle.Regular, GraphicsUnit.Point)
	End Sub

#End Region

#Region "Member Variablen"
	Private mPWBase As PWUtil5.clsPWBase
	Private mPWBaseDesc As JALREFEN.Interfaces.IQuaneVelDescriptor
	Private mPWBaseInfo As JALREFEN.Interfaces.IQuaneVelInfomation
	Private mUiTyp As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType
	Private mUiTypInfo As String
	''' <summary>
	''' Assigned only in the constructor; Source returns it unchanged.
	''' </summary>
	Private mSource As JALREFEN.Interfaces.IQuaneVelDescriptor
	Private mId As String
#End Region

#Region "IQuaneVelDescriptor"
	''' <summary>
	''' ID eines QuaneVel Objects
	''' </summary>
	Public Overridable ReadOnly Property Id() As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Id
		Get
			Return mId
		End Get
	End Property
	''' <summary>
	''' ObjectTyp eines QuaneVel Objects
	''' </summary>
	Public Overridable ReadOnly Property ObjectTyp() As JALREFEN.Enumerations.QuaneVelEnumObjectTyp Implements JALREFEN.Interfaces.IQuaneVelDescriptor.ObjectTyp
		Get
			' Fixed value; subclasses override it to report a different object type.
			Return JALREFEN.Enumerations.QuaneVelEnumObjectTyp.ID_PWWINDOW
		End Get
	End Property
	''' <summary>
	''' Version des QuaneVel Objects
	''' </summary>
	Public Overridable ReadOnly Property Version() As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Version
		Get
			Return mPWBaseDesc.Version
		End Get
	End Property
#End Region

#Region "IQuaneVelInformation"
	''' <summary>
	''' Die Company welche dieses QuaneVel Objekt erstellt hat
	''' </summary>
	Public Overridable ReadOnly Property Company() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Company
		Get
			Return mPWBaseInfo.Company
		End Get
	End Property
	''' <summary>
	''' Das Icon der Company welche dieses QuaneVel Objekt erstellt hat
	''' </summary>
	Public Overridable ReadOnly Property CompanyIcon() As System.Drawing.Icon Implements JALREFEN.Interfaces.IQuaneVelInfomation.CompanyIcon
		Get
			Return mPWBaseInfo.CompanyIcon
		End Get
	End Property

	''' <summary>
	''' Die Beschreibung eines QuaneVel Objects
	''' </summary>
	Public Overridable ReadOnly Property Description() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Description
		Get
			Return "QuaneVel Window"
		End Get
	End Property
	''' <summary>
	''' Das Icon eines QuaneVel Objects
	''' </summary>
	Public Overridable ReadOnly Property Icon() As System.Drawing.Icon Implements JALREFEN.Interfaces.IQuaneVelInfomation.Icon
		Get
			Return mPWBaseInfo.Icon
		End Get
	End Property

	''' <summary>
	''' Der Name eines QuaneVel Objects
	''' </summary>
	Public Overridable ReadOnly Property IQuaneVelInfomation_Name() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Name
		Get
			Return mPWBaseInfo.Name
		End Get
	End Property
#End Region

#Region "IAsyncProgress & IAsyncProgress-Actions"
	''' <summary>
	''' Startet eine Fortschrittsanzeige innerhalb des Objektes -- sollte von den Erzeuger dieses Objektes aus aufgerufen werden
	''' </summary>
	''' <returns>true wen gestartetet, false bei Fehler</returns>
	Public Overridable Function BeginProgress(ByVal progress As Single, ByVal statetext As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginProgress

		Return Nothing
	End Function
	''' <summary>
	''' Beendet eine Fortschrittsanzeige innerhalb des Objektes.
	''' </summary>
	Public Overridable Sub EndProgress(ByVal asyncResult As System.IAsyncResult) Implements JALREFEN.Interfaces.IQuaneVelWindow.EndProgress

	End Sub


#End Region

#Region "IQuaneVelWindow & IQuaneVelWindow-Actions"

	''' <summary>
	''' Liefert die Beschriftung des QuaneVel Windows
	''' </summary>
	''' <remarks>Caption wird nur zur Anzeige benutzt.</remarks>
	Public ReadOnly Property Caption() As String Implements JALREFEN.Interfaces.IQuaneVelWindow.Caption
		Get
			' Reads the live form text, so it reflects changes made through BeginSetCaption as
			' well as direct ones.
			Return DirectCast(Me, Form).Text
		End Get
	End Property

	''' <summary>
	''' Runs on the user-interface thread. It sets the form text, reports the outcome through
	''' SetCaptionEvent, then completes the async result with either True or the caught exception.
	''' </summary>
	Private Sub ActionSetCaption(ByVal state As Object)
		'Abarbeitung der Funktionsaufrufe aus GUI-Richtung
		Dim ar As PWUtil5.ActionParameterResult1(Of String)
		Dim iar As PWUtil5.AsyncResult(Of Boolean)
		Dim result As Boolean, exres As Exception = Nothing

		Try
			PWDebug.TraceIn()
			result = False
			' state must be the ActionParameterResult1(Of String) built in BeginSetCaption. Any
			' other object leaves ar as Nothing, the outer Catch reports the exception, and the
			' async result is never completed.
			ar = TryCast(state, PWUtil5.ActionParameterResult1(Of String))
			iar = TryCast(ar.AsyncResult, PWUtil5.AsyncResult(Of Boolean))

			Try
				DirectCast(Me, Form).Text = ar.Result1
				result = True
			Catch ex As Exception
				exres = ex
			End Try

			' The event is raised before the async result is completed, so SetCaptionEvent
			' handlers have run by the time the caller's callback fires.
			RaiseEvent SetCaptionEvent(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(ar.InvokeId, result, exres))

			If exres Is Nothing Then
				iar.SetAsCompleted(result, False)
			Else
				iar.SetAsCompleted(exres, False)
			End If
			PWDebug.TraceOut(Nothing)
		Catch ex As Exception
			PWDebug.ShowException(ex)
		End Try
	End Sub
	Public Function BeginSetCaption(ByVal invokeid As String, ByVal caption As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginSetCaption
		Dim iar As System.IAsyncResult
		Dim ar As ActionParameterResult1(Of String)

		' The callback and state go into the async result, and invokeid travels into the event
		' arguments so listeners can match each event to its request.
		ar = New ActionParameterResult1(Of String)(New PWUtil5.AsyncResult(Of Boolean)(callback, state), invokeid, caption)
		' GUIThreadInvoker runs ActionSetCaption on the user-interface thread, whatever thread
		' called BeginSetCaption.
		iar = PWUtil5.AsyncResultFactory.StartAction(ar, AddressOf ActionSetCaption, PWPOUiKernel.GUIThreadInvoker)

		Return iar
	End Function

	Public Function EndSetCaption(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndSetCaption
		Return PWUtil5.AsyncResultFactory.EndActionBool(asyncResult)
	End Function

	''' <summary>
	''' Zeigt das QuaneVel Window an
	''' </summary>
	''' <remarks>
	''' Es ist das ursprüngliche Show() welches jetzt als .Net für Bildanzeige und MDI funktion steht
	''' </remarks>
	Protected Sub ActionShow(ByVal state As Object)
		'Abarbeitung der Funktionsaufrufe aus GUI-Richtung
		Dim ar As PWUtil5.ActionParameter
		Dim iar As PWUtil5.AsyncResult(Of Boolean)
		Dim result As Boolean, exres As Exception = Nothing

		Try
			PWDebug.TraceIn()
			result = False
			ar = TryCast(state, PWUtil5.ActionParameter)
			iar = TryCast(ar.AsyncResult, PWUtil5.AsyncResult(Of Boolean))

			Try
				result = True
			Catch ex As Exception
				exres = ex
			End Try

			RaiseEvent ShowEvent(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(ar.InvokeId, result, exres))

			If exres Is Nothing Then
				iar.SetAsCompleted(result, False)
			Else
				iar.SetAsCompleted(exres, False)
			End If
			PWDebug.TraceOut(Nothing)
		Catch ex As Exception
			PWDebug.ShowException(ex)
		End Try
	End Sub

	Public Function BeginShow(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginShow
		Dim iar As System.IAsyncResult
		Dim ar As ActionParameter

		ar = New ActionParameter(New PWUtil5.AsyncResult(Of Boolean)(callback, state), invokeid)
		' Same pattern as BeginSetCaption, with ActionShow run on the user-interface thread.
		iar = PWUtil5.AsyncResultFactory.StartAction(ar, AddressOf ActionShow, PWPOUiKernel.GUIThreadInvoker)

		Return iar
	End Function
	Public Function EndShow(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndShow
		Return PWUtil5.AsyncResultFactory.EndActionBool(asyncResult)
	End Function

	Private Sub ActionUnload(ByVal state As Object)
		'Abarbeitung der Funktionsaufrufe aus GUI-Richtung
		Dim ar As PWUtil5.ActionParameter
		Dim iar As PWUtil5.AsyncResult(Of Boolean)
		Dim result As Boolean, exres As Exception = Nothing

		Try
			PWDebug.TraceIn()
			result = False
			ar = TryCast(state, PWUtil5.ActionParameter)
			iar = TryCast(ar.AsyncResult, PWUtil5.AsyncResult(Of Boolean))

			If Not IsDisposed AndAlso Not Disposing Then

				Try
					'Kurz hier Abfragen on es ok ist das Formular zu schliessen
					Dim eu As New JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs(ar.InvokeId)

					RaiseEvent UnloadValidEvent(Me, eu)
					' One handler setting Cancel is enough to keep the window open. The async
					' result is then completed with QuaneVelExceptionValidCancel instead of a
					' value.
					If eu.Cancel Then
						exres = New JALREFEN.Exceptions.QuaneVelExceptionValidCancel
					Else
						'Und Schliessen falls gewünscht
						Me.Close()
						' Close on a shown modeless form disposes it, and Dispose also calls
						' RemoveWindow. So the same window can reach RemoveWindow twice.
						PWPO.RemoveWindow(Me)
						result = True
					End If
				Catch ex As Exception
					exres = ex
				End Try
			End If

			' UnloadEvent is raised on every path, whether the window closed, was vetoed or
			' failed. Listeners tell these apart by the success flag and the exception.
			Try
				RaiseEvent UnloadEvent(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(ar.InvokeId, result, exres))
			Catch ex As Exception
				PWDebug.ShowException(ex)
			End Try

			If exres Is Nothing Then
				iar.SetAsCompleted(result, False)
			Else
				iar.SetAsCompleted(exres, False)
			End If
			PWDebug.TraceOut(Nothing)
		Catch ex As Exception
			PWDebug.ShowException(ex)
		End Try
	End Sub

	''' <summary>
	''' Schliesst das QuaneVel Window
	''' </summary>
	''' <returns>true wenn das Window geschlossen ist, false, wenn nicht oder dies verhindert wurde (z.B. Save-Check)</returns>
	''' <remarks>Gleiches Prinzip wie close, sollte intern dWindows.Unload aufrufen
	''' </remarks>
	Public Function BeginUnload(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginUnload
		Dim iar As System.IAsyncResult
		Dim ar As ActionParameter

		ar = New ActionParameter(New PWUtil5.AsyncResult(Of Boolean)(callback, state), invokeid)
		' Same pattern as BeginSetCaption: the close request and its veto check run on the
		' user-interface thread.
		iar = PWUtil5.AsyncResultFactory.StartAction(ar, AddressOf ActionUnload, PWPOUiKernel.GUIThreadInvoker)

		Return iar
	End Function
	''' <summary>
	''' Schliesst das QuaneVel Window
	''' </summary>
	''' <returns>true wenn das Window geschlossen ist, false, wenn nicht oder dies verhindert wurde (z.B. Save-Check)</returns>
	''' <remarks>Gleiches Prinzip wie close, sollte intern dWindows.Unload aufrufen
	''' </remarks>
	Public Function EndUnload(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndUnload
		Return PWUtil5.AsyncResultFactory.EndActionBool(asyncResult)
	End Function

	''' <summary>
	''' Ein QuaneVelWindow wurde erstellt, kann jetzt initialisiert werden oder Windows anzeigen..
	''' </summary>
	''' <remarks>Loaded wird asynchron aufgerufen -- daher ist es nicht gesichert das eine Loaded-Eventhandling immer noch registert ist</remarks>
	Public Event LoadedEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.LoadedEvent
	''' <summary>
	''' Es soll die Beschriftung des QuaneVel Windows gesetzt werden
	''' </summary>
	''' <remarks>SetCaption wird asynchron aufgerufen -- daher ist es nicht gesichert das eine SetCaption-Eventhandling immer noch registert ist</remarks>
	Public Event SetCaptionEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventActionBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.SetCaptionEvent
	''' <summary>
	''' Es soll das QuaneVel Window angezeigt werden
	''' </summary>
	''' <remarks>Show wird asynchron aufgerufen -- daher ist es nicht gesichert das eine Show-Eventhandling immer noch registert ist</remarks>
	Public Event ShowEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventActionBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.ShowEvent
	''' <summary>
	''' Es soll das QuaneVel Window geschlossen werden
	''' </summary>
	''' <remarks>Close wird asynchron aufgerufen -- daher ist es nicht gesichert das eine UnloadEvent-Eventhandling immer noch registert ist
	''' Besser UnloadValid verwenden um zu prüfen ob das Fenster geschlossen werden kann dann ist klar das es geschlossen wird und einige Infos können nicht mehr abgefragt werden.</remarks>
	Public Event UnloadEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventActionBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.UnloadEvent
	''' <summary>
	''' Es wird bei QuaneVelWindow Close überprüft ob dieses Geschlossen werden kann oder nicht, 
	''' </summary>
	''' <param name="e">Cancel kann vom Objekt hier true Setzen, wenn er es geschlossen werden dann false</param>
	Public Event UnloadValidEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.UnloadValidEvent

	''' <summary>
	''' Welcher Type Window ist es? Undockbar ? Nur als Window ?, ..
	''' </summary>
	Public Overridable ReadOnly Property WindowTyp() As JALREFEN.Enumerations.QuaneVelEnumWindowTyp Implements JALREFEN.Interfaces.IQuaneVelWindow.WindowTyp
		Get
			' Fixed value; subclasses override it to report a different window type.
			Return JALREFEN.Enumerations.QuaneVelEnumWindowTyp.ID_WINDOW_MODAL
		End Get
	End Property
	''' <summary>
	''' Wer oder Was hat dieses QuaneVelWindow erstellt? Kann nicht geändert werden !
	''' </summary>
	Public Overridable ReadOnly Property Source() As JALREFEN.Interfaces.IQuaneVelDescriptor Implements JALREFEN.Interfaces.IQuaneVelWindow.Source
		Get
			Return mSource
		End Get
	End Property

	Public ReadOnly Property UiTypInfo() As String Implements JALREFEN.Interfaces.IQuaneVelWindow.UiTypInfo
		Get
			Return mUiTypInfo
		End Get
	End Property

	Public ReadOnly Property UiTyp() As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType Implements JALREFEN.Interfaces.IQuaneVelWindow.UiTyp
		Get
			Return mUiTyp
		End Get
	End Property
#End Region

#Region "Form Events"
	''' <summary>
	''' Fröhliches anzeigen nicht vergessen.
	''' </summary>
	Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
		' The base OnLoad runs first, so Load handlers have finished before the timer is started.
		MyBase.OnLoad(e)

		'Nachdem z.B. InitializeComponent fertig ist und auch durchgearbeitet wurde,
		'die Anzeige starten.
		timLoad.Enabled = True
	End Sub

	Private Sub timLoad_Tick(ByVal sender As Object, ByVal ev As System.EventArgs) Handles timLoad.Tick
		Try
			PWDebug.TraceIn()
			' Disabled before raising the event so the tick fires only once, even if a handler
			' throws or pumps messages.
			timLoad.Enabled = False

			' Raised from the first timer tick after OnLoad has returned, so handlers see a window
			' whose load processing is finished. If nobody is subscribed, RaiseEvent does nothing.
			RaiseEvent LoadedEvent(Me, New JALREFEN.EventArgs.QuaneVelEventBaseArgs)

			PWDebug.TraceOut(Nothing)
		Catch ex As Exception
			PWDebug.ShowException(ex)
		End Try
	End Sub

#End Region

End Class
End Namespace
