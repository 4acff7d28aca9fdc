Imports System.Runtime.InteropServices

''' <summary>
''' COM-visible; when the parameterless constructor is used, _component stays Nothing.
''' </summary>
<ComVisible(True)> _
Public Class VB6OcxEventDispatcher

	Private _component As IVB6Component

	Public Sub New()
	End Sub

	Public Sub New(component As IVB6Component)
		_component = component
	End Sub


	Public Sub DispatchErrorEvent(eventName As String, number As Int16, ByRef description As String, scode As Integer, source As String, helpFile As String, helpContext As Integer, ByRef cancelDisplay As Boolean)

		' Slot order matters: slots 1 and 6 are read back after dispatch, so changes a handler
		' makes to description or cancelDisplay reach the caller.
		Dim args(6) As Object
		args(0) = number
		args(1) = description
		args(2) = scode
		args(3) = source
		args(4) = helpFile
		args(5) = helpContext
		args(6) = cancelDisplay

		' Dispatch the event
		VB6Utils.DispatchEvent(_component, eventName, args)

		' Pass back outbound arguments
		description = CStr(args(1))
		cancelDisplay = CBool(args(6))

	End Sub

	''' <summary>
	''' Dispatches the event to the component.
	''' </summary>
	Public Sub DispatchEvent(eventName As String, value As Object)
		' Package the arguments
		Dim args(0) As Object
		args(0) = value

		' Dispatch the event
		VB6Utils.DispatchEvent(_component, eventName, args)
	End Sub

	''' <summary>
	''' Dispatches the event with an empty array as its value.
	''' </summary>
	Public Sub DispatchEvent0(eventName As String)
		' The empty array is passed as the single value, so handlers receive one argument (an
		' empty array), not zero arguments.
		DispatchEvent(eventName, New Object() {})
	End Sub

	''' <summary>
	''' Dispatches the event with two arguments to the component.
	''' </summary>
	Public Sub DispatchEvent2(eventName As String, value As Object, value2 As Object)

		VB6Utils.DispatchEvent(_component, eventName, New Object() {value, value2})

	End Sub


End Class
