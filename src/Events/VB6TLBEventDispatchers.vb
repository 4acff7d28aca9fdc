' Dispatches data-member, key, key-press, hit-test and integer events to subscriber delegates.
' Apart from the integer event, every value is ByRef. In those classes EventHandler and Raise pack
' the values into a single array, Dispatch invokes the handler on typed locals and writes every
' local back into args, and the caller copies each slot out again. The integer event passes its
' single value on and returns nothing. In each class the positions used for packing, unpacking,
' writing back and reading back must stay aligned.
Imports VB = Microsoft.VisualBasic

Namespace Events
Public Class VB6GetDataMemberEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByRef dataMember As String, ByRef data As Object)
	Public Sub EventHandler(ByRef dataMember As String, ByRef data As Object)
		Dim args() As Object = New Object() {dataMember, data}

		Interceptor.DispatchEvent(args)

		dataMember = CStr(args(0))
		data = args(1)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim dataMember As String = CStr(args(0))
		' data is kept as an Object with no conversion, so whatever object a handler assigns is
		' exactly what the caller receives.
		Dim data As Object = args(1)

		If (index < 0) Then
			CType(handler, VB6GetDataMemberEventHandler).Invoke(dataMember, data)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, dataMember, data)
		End If

		args(0) = dataMember : args(1) = data
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef dataMember As String, ByRef data As Object)
		Dim args() As Object = New Object() {dataMember, data}

		VB6Utils.DispatchEvent(sender, eventName, args)

		dataMember = CStr(args(0))
		data = args(1)
	End Sub
End Class

Public Class VB6KeyEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByRef keyCode As Int16, ByRef shift As Int16)
	Public Sub EventHandler(ByRef keyCode As Int16, ByRef shift As Int16)
		Dim args() As Object = New Object() {keyCode, shift}

		Interceptor.DispatchEvent(args)

		' A handler can change keyCode, for example to 0, and the caller sees the new value here.
		' CShort converts the boxed Int16 the array holds.
		keyCode = CShort(args(0))
		shift = CShort(args(1))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim keyCode As Int16 = CShort(args(0))
		Dim shift As Int16 = CShort(args(1))

		If (index < 0) Then
			CType(handler, VB6KeyEventHandler).Invoke(keyCode, shift)
		Else
			' index is ByVal in Dispatch, so a change a control-array handler makes to its ByRef
			' index is dropped and never reaches the caller.
			CType(handler, ArrayEventHandler).Invoke(index, keyCode, shift)
		End If

		args(0) = keyCode : args(1) = shift
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef keyCode As Int16, ByRef shift As Int16)
		Dim args() As Object = New Object() {keyCode, shift}

		VB6Utils.DispatchEvent(sender, eventName, args)

		keyCode = CShort(args(0))
		shift = CShort(args(1))
	End Sub
End Class

Public Class VB6KeyPressEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByRef keyAscii As Int16)
	Public Sub EventHandler(ByRef keyAscii As Int16)
		Dim args() As Object = New Object() {keyAscii}

		Interceptor.DispatchEvent(args)

		' The array has one element, so slot 0 carries keyAscii both in and out.
		keyAscii = CShort(args(0))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim keyAscii As Int16 = CShort(args(0))

		If (index < 0) Then
			CType(handler, VB6KeyPressEventHandler).Invoke(keyAscii)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, keyAscii)
		End If

		args(0) = keyAscii
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef keyascii As Int16)
		Dim args() As Object = New Object() {keyascii}

		VB6Utils.DispatchEvent(sender, eventName, args)

		keyascii = CShort(args(0))
	End Sub
End Class

Public Class VB6HitTestEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByRef x As Single, ByRef y As Single, ByRef hitResult As Int16)
	Public Sub EventHandler(ByRef x As Single, ByRef y As Single, ByRef hitResult As Int16)
		Dim args() As Object = New Object() {x, y, hitResult}

		Interceptor.DispatchEvent(args)

		x = CSng(args(0))
		y = CSng(args(1))
		hitResult = CShort(args(2))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim x As Single = CSng(args(0))
		Dim y As Single = CSng(args(1))
		' This local is called result here, but it fills the hitResult slot at position 2.
		Dim result As Int16 = CShort(args(2))

		If (index < 0) Then
			CType(handler, VB6HitTestEventHandler).Invoke(x, y, result)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, x, y, result)
		End If

		args(0) = x : args(1) = y : args(2) = result
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef x As Single, ByRef y As Single, ByRef hitResult As Int16)
		Dim args() As Object = New Object() {x, y, hitResult}

		VB6Utils.DispatchEvent(sender, eventName, args)

		x = CSng(args(0))
		y = CSng(args(1))
		hitResult = CShort(args(2))
	End Sub
End Class

Public Class VB6IntegerEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal value As Int32)
	''' <summary>
	''' The value goes out as a single separate argument and is ByVal, so nothing is read back after
	''' dispatch.
	''' </summary>
	Public Sub EventHandler(ByVal Value As Int32)
		Interceptor.DispatchEvent(Value)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim value As Int32 = CInt(args(0))

		If (index < 0) Then
			CType(handler, VB6IntegerEventHandler).Invoke(value)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, value)
		End If
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As Int32)
		VB6Utils.DispatchEvent(sender, eventName, value)
	End Sub
End Class

End Namespace
