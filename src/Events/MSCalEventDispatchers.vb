' Dispatches calendar events: a date click, a size query for a callback field, and a request for
' bold-day flags starting at a date. Dates are converted with VB6Methods.CDate6 rather than a
' direct cast. The size and bold-day events return data through ByRef parameters. Their
' EventHandler and Raise therefore pack the values into one array, Dispatch overwrites the
' returned slot after the handler runs, and the caller copies that slot back out.
Imports VBLibrary.FrameworkUtils
Imports VB = Microsoft.VisualBasic
Namespace Events
Public Class VB6DateClickEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal dateClicked As Date)
	Public Sub EventHandler(ByVal dateClicked As Date)
		Interceptor.DispatchEvent(dateClicked)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim dateClicked As Date = VB6Methods.CDate6(args(0))

		If (index < 0) Then
			CType(handler, VB6DateClickEventHandler).Invoke(dateClicked)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, dateClicked)
		End If
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal dateClicked As Date)
		VB6Utils.DispatchEvent(sender, eventName, dateClicked)
	End Sub
End Class

Public Class VB6FormatSizeEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal callbackField As String, ByRef size As Int16)
	Public Sub EventHandler(ByVal callbackField As String, ByRef size As Int16)
		Dim args() As Object = New Object() {callbackField, size}

		Interceptor.DispatchEvent(args)

		' Only size is read back, because callbackField is input to the handler.
		size = CShort(args(1))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim callbackField As String = CStr(args(0))
		Dim size As Int16 = CShort(args(1))

		If (index < 0) Then
			CType(handler, VB6FormatSizeEventHandler).Invoke(callbackField, size)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, callbackField, size)
		End If

		args(1) = size
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal callbackField As String, ByRef size As Int16)
		Dim args() As Object = New Object() {callbackField, size}

		VB6Utils.DispatchEvent(sender, eventName, args)

		size = CShort(args(1))
	End Sub
End Class

Public Class VB6GetDayBoldEventDispatcher : Inherits VB6EventDispatcherBase
	''' <summary>
	''' state is an array passed ByRef, so a handler may either fill in the existing array or assign
	''' a new one. Both reach the caller, because Dispatch stores whatever array its local refers to
	''' afterwards.
	''' </summary>
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal startDate As Date, ByVal count As Int16, ByRef state() As Boolean)
	Public Sub EventHandler(ByVal startDate As Date, ByVal count As Int16, ByRef state() As Boolean)
		Dim args() As Object = New Object() {startDate, count, state}

		Interceptor.DispatchEvent(args)

		state = CType(args(2), Boolean())
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim startDate As Date = VB6Methods.CDate6(args(0))
		Dim count As Int16 = CShort(args(1))
		Dim state() As Boolean = CType(args(2), Boolean())

		If (index < 0) Then
			CType(handler, VB6GetDayBoldEventHandler).Invoke(startDate, count, state)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, startDate, count, state)
		End If

		' args(2) now holds either the original array, possibly altered in place, or the
		' replacement the handler assigned.
		args(2) = state
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal startDate As Date, ByVal count As Int16, ByRef state() As Boolean)
		Dim args() As Object = New Object() {startDate, count, state}

		VB6Utils.DispatchEvent(sender, eventName, args)

		' CType throws InvalidCastException if args(2) does not hold a Boolean array, while
		' Nothing passes through as Nothing.
		state = CType(args(2), Boolean())
	End Sub
End Class

End Namespace
