' Declares the handler signatures for these events; each ByRef parameter is a value a handler may
' change, which a dispatcher class can copy back to whoever raised the event.
Option Explicit On

Namespace Events

''' <summary>
''' All four arguments are ByRef, and VB6MouseEventDispatcher copies each of them back after the
''' handler runs.
''' </summary>
Public Delegate Sub VB6MouseEventHandler(ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)
Public Delegate Sub VB6NavigateErrorEventHandler(ByVal pDisp As Object, ByRef url As Object, ByRef frame As Object, ByRef statusCode As Object, ByRef cancel As Boolean)
Public Delegate Sub VB6NewWindow2EventHandler(ByRef ppDisp As Object, ByRef cancel As Boolean)
Public Delegate Sub VB6OLECompleteDragEventHandler(ByRef effect As Integer)
''' <summary>
''' Every argument is ByRef, but VB6OLEDragDropEventDispatcher.Dispatch writes only effect back into
''' its argument array.
''' </summary>
Public Delegate Sub VB6OLEDragDropEventHandler(ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)
Public Delegate Sub VB6OLEDragOverEventHandler(ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single, ByRef state As Short)
Public Delegate Sub VB6OLEGiveFeedbackEventHandler(ByRef effect As Integer, ByRef defaultCursors As Boolean)
Public Delegate Sub VB6OLESetDataEventHandler(ByRef data As VB6DataObject, ByRef dataFormat As Short)
Public Delegate Sub VB6OLEStartDragEventHandler(ByRef data As VB6DataObject, ByRef allowedEffects As Integer)
''' <summary>
''' Delegates with only ByVal parameters, like this one, have nothing copied back, so their
''' dispatchers skip the write-back step.
''' </summary>
Public Delegate Sub VB6PanelEventHandler(ByVal panel As VB6Panel)
Public Delegate Sub VB6ProgressChangeEventHandler(ByVal progress As Integer, ByVal progressMax As Integer)
''' <summary>
''' cancel is a Short here, unlike the Boolean cancel in VB6NavigateErrorEventHandler,
''' VB6NewWindow2EventHandler and VB6SelChangeEventHandler.
''' </summary>
Public Delegate Sub VB6QueryUnloadEventHandler(ByRef cancel As Short, ByRef unloadMode As Short)
Public Delegate Sub VB6RemoteDataErrorEventHandler(ByVal number As Integer, ByRef description As String, ByVal scode As Integer, ByVal source As String, ByVal helpFile As String, ByVal helpContext As Integer, ByRef cancelDisplay As Boolean)
Public Delegate Sub VB6SelChangeEventHandler(ByVal startDate As Date, ByVal endDate As Date, ByRef cancel As Boolean)
Public Delegate Sub VB6SettingChangedEventHandler(ByVal item As Short)
Public Delegate Sub VB6ShortEventHandler(ByVal value As Short)
Public Delegate Sub VB6StringEventHandler(ByVal name As String)
Public Delegate Sub VB6TreeNodeEventHandler(ByVal node As VB6Node)
''' <summary>
''' pDisp is ByVal and is never returned; nPage and fDone are untyped Object, so their dispatcher
''' passes them through without any conversion.
''' </summary>
Public Delegate Sub VB6UpdatePageStatusEventHandler(ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)

End Namespace
