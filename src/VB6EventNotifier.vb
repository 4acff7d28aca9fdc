''' <summary>
''' Manages event and method call notification and supports filtered listening to such 
''' notifications.
''' </summary>
Public Class VB6EventNotifier
    ''' <summary>
    ''' Notifies when an event has completed.
    ''' </summary>
    ''' <remarks>
    ''' This event does not fire when VB6EventNotifier notification is disabled while any 
    ''' event is in progress.
    ''' </remarks>
    Public Shared Event AfterControlEvent As NotifyEventHandler

    ''' <summary>
    ''' Notifies when an event has been raised but before any event code is executed.
    ''' </summary>
    ''' <remarks>
    ''' This event does not fire when VB6EventNotifier notification is disabled while this 
    ''' event is in progress.
    ''' </remarks>
    Public Shared Event BeforeControlEvent As NotifyEventHandler

    ''' <summary>
    ''' Contains whether notification is enabled on all threads.
    ''' </summary>
    Private Shared s_notificationIsEnabled As Boolean = True

    ''' <summary>
    ''' Contains whether notification is active (in progress) on this thread to prevent 
    ''' recursion.
    ''' </summary>
    <ThreadStatic()> _
    Private Shared t_notificationIsActive As Boolean

    ''' <summary>
    ''' Disables notification of all information. 
    ''' </summary>
    ''' <remarks>
    ''' Performance monitors typically implicitly turn off notification within their 
    ''' notification code.
    ''' </remarks>
    Public Shared Sub Disable()
        ' Affects every thread. Calls are not counted, so one Enable undoes any number of Disable
        ' calls.
        s_notificationIsEnabled = False
    End Sub

    ''' <summary>
    ''' Enables notification of all information. 
    ''' </summary>
    ''' <remarks>
    ''' Performance monitors typically implicitly turn on notification outside of their 
    ''' notification code.
    ''' </remarks>
    Public Shared Sub Enable()
        s_notificationIsEnabled = True
    End Sub

    ''' <summary>
    ''' Returns a value which determines whether an event has listeners in the current 
    ''' thread or not.
    ''' </summary>
    ''' <param name="deleg">The contents to be checked to ensure existence of listeners.</param>
    Private Shared Function EventHasListeners(ByVal deleg As [Delegate]) As Boolean
        ' The per-thread flag drops any notification raised while a listener is running on the
        ' same thread, so listeners are never re-entered. Other threads are not affected.
        Return s_notificationIsEnabled AndAlso Not t_notificationIsActive AndAlso deleg IsNot Nothing AndAlso deleg.GetInvocationList IsNot Nothing
    End Function

    ''' <summary>
    ''' Raises the AfterControlEvent event.
    '''	Indicates that any unprevented control event has occurred.
    ''' </summary>
    Friend Shared Sub NotifyAfterEvent(ByVal source As Object, ByVal eventName As String, ByVal eventArgs As Object())
        If EventHasListeners(AfterControlEventEvent) Then
            Try
                ' Set before the arguments object is built and the event is raised, so anything
                ' either one triggers on this thread is not reported.
                t_notificationIsActive = True
                Dim ncea As New VB6NotifyEventArgs(source, eventName, eventArgs)
                RaiseEvent AfterControlEvent(ncea)
            Finally
                ' Resetting to False rather than to a saved value is sound here, because
                ' EventHasListeners returned True only if the flag was False. An exception from a
                ' listener still reaches the caller after this reset.
                t_notificationIsActive = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Raises the BeforeControlEvent event.
    '''	Indicates that the an unprevented control event has occurred or is about to occur.
    ''' Listeners should set e.Cancel True if the event should be be canceled.
    ''' </summary>
    ''' <returns>Whether the interceptor has set e.Cancel to True = the action is now 
    ''' canceled.</returns>
    Friend Shared Function NotifyBeforeEvent(ByVal source As Object, ByVal eventName As String, ByVal eventArgs As Object()) As Boolean
        If Not EventHasListeners(BeforeControlEventEvent) Then
            ' With no listeners, or while already inside a notification on this thread, the event
            ' is reported as not canceled.
            Return False
        End If

        Try
            t_notificationIsActive = True
            Dim ncea As New VB6NotifyEventArgs(source, eventName, eventArgs)
            RaiseEvent BeforeControlEvent(ncea)
            ' All listeners share one arguments object. Cancel is read after the last one has run,
            ' so it holds whatever value the last writer set.
            Return ncea.Cancel
        Finally
            t_notificationIsActive = False
        End Try
    End Function

    ''' <summary>
    ''' Checks if notification is activated for the thread.
    ''' </summary>
    Public Shared ReadOnly Property IsEnabled() As Boolean
        Get
            ' Reports only the flag shared by all threads; the per-thread active flag is kept
            ' separately.
            Return s_notificationIsEnabled
        End Get
    End Property
End Class
