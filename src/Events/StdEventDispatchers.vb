' Defines VB6EventDispatcherBase, the abstract base each dispatcher extends, along with
' dispatchers for the argument-less event and the drag-drop and drag-over events. Each subclass
' supplies three members: EventHandler, which forwards to the Interceptor held in the base; a
' Dispatch override that invokes a subscriber delegate; and a shared Raise that goes through
' VB6Utils.DispatchEvent. GetControlArrayHandler looks up the nested type called ArrayEventHandler
' on the actual subclass. For that reason every subclass declares a delegate of exactly that name,
' with the Int16 index as its first parameter.
Imports VBLibrary.VB6VBControlExtender
Imports VB = Microsoft.VisualBasic
Imports Forms = System.Windows.Forms

Namespace Events
Public Class VB6EventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16)
	Public Sub EventHandler()
		Interceptor.DispatchEvent()
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		' With no event values the args array is unused, and only the sign of index chooses
		' between the plain delegate and the control-array delegate.
		If (index < 0) Then
			CType(handler, VB6EventHandler).Invoke()
		Else
			CType(handler, ArrayEventHandler).Invoke(index)
		End If
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String)
		VB6Utils.DispatchEvent(sender, eventName)
	End Sub
End Class

Public Class VB6DragDropEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByRef source As Forms.Control, ByRef x As Single, ByRef y As Single)
	Public Sub EventHandler(ByRef source As Forms.Control, ByRef x As Single, ByRef y As Single)
		' All three values are ByRef, so each one is read back after dispatch. That includes
		' source, which a handler may replace with another control.
		Dim args() As Object = New Object() {source, x, y}

		Interceptor.DispatchEvent(args)

		source = CType(args(0), Forms.Control)
		x = CSng(args(1))
		y = CSng(args(2))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim source As Forms.Control = CType(args(0), Forms.Control)
		Dim x As Single = CSng(args(1))
		Dim y As Single = CSng(args(2))

		If (index < 0) Then
			CType(handler, VB6DragDropEventHandler).Invoke(source, x, y)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, source, x, y)
		End If

		args(0) = source : args(1) = x : args(2) = y
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef source As Forms.Control, ByRef x As Single, ByRef y As Single)
		Dim args() As Object = New Object() {source, x, y}

		VB6Utils.DispatchEvent(sender, eventName, args)

		source = CType(args(0), Forms.Control)
		x = CSng(args(1))
		y = CSng(args(2))
	End Sub
End Class

Public Class VB6DragOverEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByRef source As Forms.Control, ByRef x As Single, ByRef y As Single, ByRef state As Int16)
	Public Sub EventHandler(ByRef source As Forms.Control, ByRef x As Single, ByRef y As Single, ByRef state As Int16)
		Dim args() As Object = New Object() {source, x, y, state}

		Interceptor.DispatchEvent(args)

		source = CType(args(0), Forms.Control)
		x = CSng(args(1))
		y = CSng(args(2))
		state = CShort(args(3))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim source As Forms.Control = CType(args(0), Forms.Control)
		Dim x As Single = CSng(args(1))
		Dim y As Single = CSng(args(2))
		Dim state As Int16 = CShort(args(3))

		If (index < 0) Then
			CType(handler, VB6DragOverEventHandler).Invoke(source, x, y, state)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, source, x, y, state)
		End If

		' The order here must mirror the unpacking above: slot 0 is source, 1 is x, 2 is y and 3
		' is state.
		args(0) = source : args(1) = x : args(2) = y : args(3) = state
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef source As Forms.Control, ByRef x As Single, ByRef y As Single, ByRef state As Int16)
		Dim args() As Object = New Object() {source, x, y, state}

		VB6Utils.DispatchEvent(sender, eventName, args)

		source = CType(args(0), Forms.Control)
		x = CSng(args(1))
		y = CSng(args(2))
		state = CShort(args(3))
	End Sub
End Class

Public MustInherit Class VB6EventDispatcherBase
	Public MustOverride Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)

	Public Function GetControlArrayHandler(ByVal target As Object, ByVal methodInfo As System.Reflection.MethodInfo) As [Delegate]
		' GetNestedType finds only public nested types by default, and a subclass without one
		' makes the type argument Nothing, which throws ArgumentNullException. With
		' throwOnBindFailure set to False, CreateDelegate returns Nothing instead of throwing when
		' methodInfo does not fit the ArrayEventHandler signature.
		Return [Delegate].CreateDelegate(Me.GetType().GetNestedType("ArrayEventHandler"), target, methodInfo, False)
	End Function
	''' <summary>
	''' This must be set before any subclass's EventHandler runs, because EventHandler uses it
	''' without a null check.
	''' </summary>
	Public Property Interceptor() As EventInterceptor
		Get
			Return _Interceptor
		End Get
		Set(ByVal Value As EventInterceptor)
			_Interceptor = Value
		End Set
	End Property

	Private _Interceptor As EventInterceptor

End Class
End Namespace
