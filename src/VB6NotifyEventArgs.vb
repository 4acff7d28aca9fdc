Imports System
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
''' <summary>
''' This class models the notification the operation can be stopped.
''' </summary>
Public Class VB6NotifyEventArgs
    Inherits CancelEventArgs

    Private _Arguments() As Object
    Private _EventName As String
    Private _Source As Object

    ''' <summary>
    ''' Creates a new warning notification.
    ''' </summary>
    ''' <param name="source">The object for which the warning is raised.</param>
    ''' <param name="eventName">The event name.</param>
    ''' <param name="eventArgs">Used to assign the <see cref="P:Arguments"/> property.</param>
    Public Sub New(ByVal source As Object, ByVal eventName As String, ByVal eventArgs() As Object)
        ' The arguments array is stored as given, not copied. Cancel starts as False.
        Me.Source = source
        Me.EventName = eventName
        Me.Arguments = eventArgs
    End Sub

    ''' <summary>
    ''' Raises the warning event handlers, if the control raising the warning is
    ''' still active.
    ''' </summary>
    ''' <param name="cancel">Used to assign the <see cref="P:CancelEventArgs.Cancel"/> property.</param>
    Public Sub DispatchEvent(ByVal cancel As Boolean)
        ' Source must implement IVB6Control, or the cast throws InvalidCastException.
        Me.Cancel = cancel
        DispatchEvent(CType(Me.Source, IVB6Control), Me.EventName, Me.Arguments)
    End Sub

    ''' <summary>
    ''' Raises the warning event handlers, if the control raising the warning is
    ''' still active.
    ''' </summary>
    ''' <param name="ctrl">The IVB6Control instance.</param>
    ''' <param name="eventName">The event name.</param>
    ''' <param name="arguments">The event arguments.</param>
    Public Sub DispatchEvent(ByVal ctrl As IVB6Control, ByVal eventName As String, ByVal ParamArray arguments() As Object)
        ' ctrl must also be usable as an IVB6Component, or the cast throws. The arguments are
        ' passed through unchanged.
        VB6Utils.DispatchEvent(CType(ctrl, IVB6Component), eventName, arguments)
    End Sub

    ''' <summary>
    ''' Returns the arguments of the event that generated the warning notification.
    ''' </summary>
    ''' <value>An <see cref="T:Array"/> of objects.</value>
    Public Property Arguments() As Object()
        Get
            Return _Arguments
        End Get
        Set(ByVal value() As Object)
            _Arguments = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the name of the event that generated the warning notification.
    ''' </summary>
    ''' <value>A <see cref="T:String"/>.</value>
    Public Property EventName() As String
        Get
            Return _EventName
        End Get
        Set(ByVal value As String)
            _EventName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the source of the warning notification.
    ''' </summary>
    Public Property Source() As Object
        Get
            Return _Source
        End Get
        Set(ByVal value As Object)
            _Source = value
        End Set
    End Property

End Class
