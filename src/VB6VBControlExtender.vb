' Wraps a component, normally a Windows Forms control, in an extender that exposes VB6-style
' properties and methods and re-raises the control's events. Property reads, writes and method
' calls are forwarded by name through VB6Helpers.Invoke and VB6Helpers.Set to InnerControl.
' Callers should get the extender through the CType from Component, which caches one extender per
' control so that event wiring happens only once. The constructor binds five named events to the
' private Control_ methods and routes other events with a registered dispatcher through an
' EventInterceptor, whose DispatchEvent calls RaiseTheEvent. RaiseTheEvent packs the arguments
' into a VB6EventInfo, raises ObjectEvent, and writes any changed values back into the argument
' array.
Imports System.Reflection

<VB6Object("VB.VBControlExtender")> _
Public Class VB6VBControlExtender
#Region "Fields"
    ' VB6 common control extender object implementation
    ' see http://msdn.microsoft.com/en-us/library/aa262339(VS.60).aspx

    Private ReadOnly _interceptors As New List(Of EventInterceptor)
    ''' <summary>
    ''' Holds at most one extender per component; the table references its keys weakly, so an entry
    ''' lasts only as long as its control is reachable and never keeps a discarded control alive.
    ''' </summary>
    Private Shared ReadOnly s_extenders As New System.Runtime.CompilerServices.ConditionalWeakTable(Of System.ComponentModel.Component, VB6VBControlExtender)

#End Region

#Region "Type Conversion Operators"
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6VBControlExtender
        Return VB6Variant.ConvertToType(Of VB6VBControlExtender)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6VBControlExtender) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6VBControlExtender)(obj)
    End Operator

    ''' <summary>
    ''' Returns the wrapped component, so converting that component back through the operator below
    ''' finds the same cached extender.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal extender As VB6VBControlExtender) As System.ComponentModel.Component
        If extender Is Nothing Then Return Nothing
        Return extender.InnerControl
    End Operator

    ''' <summary>
    ''' The first conversion of a control builds its extender, which wires the handlers to the
    ''' control; later conversions of the same control return that extender. Nothing converts to
    ''' Nothing.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal control As System.ComponentModel.Component) As VB6VBControlExtender
        If control Is Nothing Then
            Return Nothing
        Else
            ' GetValue runs the factory only when the control has no entry yet, so the constructor
            ' and its event wiring run once per control through this path.
            Return s_extenders.GetValue(control, Function(c) New VB6VBControlExtender(c))
        End If
    End Operator
#End Region

    ''' <summary>
    ''' Being Friend, this constructor can be called directly, but an extender built that way is not
    ''' cached and adds a second set of handlers to the control.
    ''' </summary>
    Friend Sub New(ByVal control As System.ComponentModel.Component)
        _innerControl = control

        ' Walks every public event of the control's runtime type; events that match neither branch
        ' below stay unwired.
        For Each control_event In control.GetType().GetEvents()
            Dim eventHandlerType As Type = control_event.EventHandlerType
            If Functions.IsAnyOf(control_event.Name, New String() {"DragDrop", "DragOver", "GotFocus", "LostFocus", "Validate"}) Then
                ' These events are raised by the extender's own handlers
                Dim handler As MethodInfo = Me.GetType().GetMethod("Control_" & control_event.Name, BindingFlags.NonPublic Or BindingFlags.Instance)
                ' Binds, for example, the control's GotFocus to Control_GotFocus; CreateDelegate
                ' throws if that method's signature is not compatible with the control's handler
                ' type, which aborts construction.
                Dim d As [Delegate] = [Delegate].CreateDelegate(control_event.EventHandlerType, Me, handler)
                control_event.AddEventHandler(control, d)
            Else
                Dim c2deh As Events.VB6EventDispatcherBase = Nothing
                ' The dispatcher registered for this handler type serves only as a template for
                ' its type; a fresh instance is created below.
                If VB6Utils.EventDispatchers.TryGetValue(eventHandlerType, c2deh) Then
                    Dim invokeMethod As MethodInfo = eventHandlerType.GetMethod("Invoke")
                    Dim paramTypes As New List(Of Type)
                    Dim paramNames As New List(Of String)
                    ' Parameter types from the delegate's Invoke choose the matching EventHandler
                    ' overload, and parameter names become the names of the VB6EventParameter
                    ' entries.
                    For Each param As ParameterInfo In invokeMethod.GetParameters()
                        paramTypes.Add(param.ParameterType)
                        paramNames.Add(param.Name)
                    Next

                    ' One interceptor per event, so RaiseTheEvent knows which event name and
                    ' parameter names to report.
                    Dim interceptor As New EventInterceptor(Me, control_event.Name, paramNames.ToArray())
                    _interceptors.Add(interceptor)

                    Dim c2deht As Type = c2deh.GetType()
                    ' InvokeMember with CreateInstance and no arguments calls the parameterless
                    ' constructor; each event gets its own dispatcher, so setting Interceptor
                    ' never overwrites the registered template.
                    c2deh = CType(c2deht.InvokeMember(Nothing, BindingFlags.CreateInstance, Nothing, Nothing, Nothing), Events.VB6EventDispatcherBase)
                    c2deh.Interceptor = interceptor
                    ' Requires an exact parameter-type match; if no overload matches, eh is
                    ' Nothing and the event is skipped, though its interceptor is already in
                    ' _interceptors.
                    Dim eh As MethodInfo = c2deht.GetMethod("EventHandler", BindingFlags.Instance Or BindingFlags.Public, Nothing, paramTypes.ToArray(), Nothing)
                    If eh IsNot Nothing Then
                        Dim d As [Delegate] = [Delegate].CreateDelegate(control_event.EventHandlerType, c2deh, eh)
                        control_event.AddEventHandler(control, d)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' ByRef parameters must match the control's DragDrop handler type for CreateDelegate to
    ''' succeed.
    ''' </summary>
    Private Sub Control_DragDrop(ByRef source As System.Windows.Forms.Control, ByRef x As Single, ByRef y As Single)
        RaiseEvent DragDrop(source, x, y)
    End Sub

    Private Sub Control_DragOver(ByRef source As System.Windows.Forms.Control, ByRef x As Single, ByRef y As Single, ByRef state As Short)
        RaiseEvent DragOver(source, x, y, state)
    End Sub

    Private Sub Control_GotFocus()
        RaiseEvent GotFocus()
    End Sub

    Private Sub Control_LostFocus()
        RaiseEvent LostFocus()
    End Sub

    ''' <summary>
    ''' cancel is ByRef so that a value set by a Validate handler can reach the control's caller.
    ''' </summary>
    Private Sub Control_Validate(ByRef cancel As Boolean)
        RaiseEvent Validate(cancel)
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Reads a member of the inner control by name and casts the returned Object to T.
    ''' </summary>
    Private Function GetExtenderProperty(Of T)(ByVal propertyName As String) As T
        Return CType(VB6Helpers.Invoke(Me.InnerControl, propertyName), T)
    End Function

    Private Function InvokeExtenderFunction(Of T)(ByVal methodName As String, ByVal ParamArray args() As Object) As T
        Return CType(VB6Helpers.Invoke(Me.InnerControl, methodName, args), T)
    End Function

    Private Sub InvokeExtenderSub(ByVal methodName As String, ByVal ParamArray args() As Object)
        VB6Helpers.Invoke(Me.InnerControl, methodName, args)
    End Sub

    ''' <summary>
    ''' Writes a member of the inner control by name; each property setter in this class routes
    ''' through here.
    ''' </summary>
    Private Sub SetExtenderProperty(ByVal propertyName As String, ByVal value As Object)
        VB6Helpers.Set(InnerControl, propertyName, value)
    End Sub


#Region "Methods"
    ''' <summary>
    ''' An omitted action is forwarded as a one-element array holding Nothing, not as an empty
    ''' argument list.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As Object = Nothing)
        InvokeExtenderSub("Drag", New Object() {action})
    End Sub

    ''' <summary>
    ''' Omitted top, width and height arrive as Single.MinValue, and all four values are always
    ''' forwarded, so the inner Move receives that value rather than a missing argument.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        InvokeExtenderSub("Move", New Object() {left, top, width, height})
    End Sub

    Public Sub SetFocus()
        InvokeExtenderSub("SetFocus", New Object() {})
    End Sub

    Public Sub ShowWhatsThis()
        ' With no arguments the ParamArray receives an empty array, the same as the explicit empty
        ' array in SetFocus.
        InvokeExtenderSub("ShowWhatsThis")
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        InvokeExtenderSub("ZOrder", New Object() {position})
    End Sub
#End Region

#Region "Event Wireups (common per VB6 docs)"
    Public Event DragDrop As VBLibrary.Events.VB6DragDropEventHandler
    Public Event DragOver As VBLibrary.Events.VB6DragOverEventHandler
    Public Event GotFocus As VBLibrary.Events.VB6EventHandler
    Public Event LostFocus As VBLibrary.Events.VB6EventHandler
    ''' <summary>
    ''' Carries every event routed through an EventInterceptor, with its name and parameters packed
    ''' in a VB6EventInfo.
    ''' </summary>
    Public Event ObjectEvent As VB6ObjectEventHandler
    Public Event Validate As VBLibrary.Events.VB6CancelEventHandler
#End Region

    ''' <summary>
    ''' Links one control event to its extender; the dispatcher holding it passes the event's
    ''' arguments to DispatchEvent.
    ''' </summary>
    Public Class EventInterceptor
        Public ReadOnly EventName As String
        Public ReadOnly ParameterNames As String()
        Public ParameterValues As Object()
        Public ReadOnly Parent As VB6VBControlExtender
        Public Sub New(ByVal parent As VB6VBControlExtender, ByVal eventName As String, ByVal paramNames As String())
            Me.Parent = parent
            Me.EventName = eventName
            Me.ParameterNames = paramNames
        End Sub
        ''' <summary>
        ''' When a caller passes an existing array instead of separate values, RaiseTheEvent writes
        ''' back into that same array, so changed values reach the caller.
        ''' </summary>
        Public Sub DispatchEvent(ByVal ParamArray parameterValues As Object())
            Parent.RaiseTheEvent(Me, parameterValues)
        End Sub
    End Class

    Friend Sub RaiseTheEvent(ByVal interceptor As EventInterceptor, ByVal parameterValues As Object())
        ' create the parameter info object
        Dim pinfo As New VB6EventInfo(interceptor.EventName)

        ' add all intercepted event parameters
        For i As Integer = 0 To interceptor.ParameterNames.Length - 1
            ' Pairs names and values by position; a value array shorter than ParameterNames throws
            ' IndexOutOfRangeException.
            pinfo.EventParameters.Add(New VB6EventParameter(interceptor.ParameterNames(i), parameterValues(i)))
        Next

        ' raise the event
        RaiseEvent ObjectEvent(pinfo)

        ' propagate all event parameters to the event
        For i As Integer = 0 To interceptor.ParameterNames.Length - 1
            ' EventParameters is read from index 1 here, so with two parameters the names at 0 and
            ' 1 take their values back from entries 1 and 2; this relies on handlers keeping the
            ' order of the entries.
            parameterValues(i) = pinfo.EventParameters(i + 1).Value
        Next
    End Sub

    ''' <summary>
    ''' Each property from here on forwards to the same-named member of InnerControl, so its
    ''' behaviour depends entirely on the wrapped control.
    ''' </summary>
    Public Property Align() As VBRUN.AlignConstants
        Get
            Return Me.GetExtenderProperty(Of VBRUN.AlignConstants)("Align")
        End Get
        Set(ByVal value As VBRUN.AlignConstants)
            Me.SetExtenderProperty("Align", value)
        End Set
    End Property

    Public Property Cancel() As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("Cancel")
        End Get
        Set(ByVal Value As Boolean)
            Me.SetExtenderProperty("Cancel", Value)
        End Set
    End Property

    Public Property CausesValidation() As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("CausesValidation")
        End Get
        Set(ByVal Value As Boolean)
            Me.SetExtenderProperty("CausesValidation", Value)
        End Set
    End Property

    Public Property Container() As Object
        Get
            Return GetExtenderProperty(Of Object)("Container")
        End Get
        Set(ByVal Value As Object)
            Me.SetExtenderProperty("Container", Value)
        End Set
    End Property

    Public Property DataBindings() As Object
        Get
            Return GetExtenderProperty(Of Object)("DataBindings")
        End Get
        Set(ByVal Value As Object)
            Me.SetExtenderProperty("DataBindings", Value)
        End Set
    End Property

    Public Property DataChanged() As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("DataChanged")
        End Get
        Set(ByVal Value As Boolean)
            Me.SetExtenderProperty("DataChanged", Value)
        End Set
    End Property

    Public Property DataField() As String
        Get
            Return GetExtenderProperty(Of String)("DataField")
        End Get
        Set(ByVal Value As String)
            Me.SetExtenderProperty("DataField", Value)
        End Set
    End Property

    Public Property DataFormat() As Object
        Get
            Return GetExtenderProperty(Of Object)("DataFormat")
        End Get
        Set(ByVal Value As Object)
            Me.SetExtenderProperty("DataFormat", Value)
        End Set
    End Property

    Public Property DataMember() As Object
        Get
            Return GetExtenderProperty(Of Object)("DataMember")
        End Get
        Set(ByVal Value As Object)
            Me.SetExtenderProperty("DataMember", Value)
        End Set
    End Property

    Public Property DataSource() As Object
        Get
            Return GetExtenderProperty(Of Object)("DataSource")
        End Get
        Set(ByVal Value As Object)
            Me.SetExtenderProperty("DataSource", Value)
        End Set
    End Property

    Public Property [Default]() As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("Default")
        End Get
        Set(ByVal Value As Boolean)
            Me.SetExtenderProperty("Default", Value)
        End Set
    End Property

    ''' <summary>
    ''' Passes an Image straight through; no conversion to or from a VB6 picture happens here.
    ''' </summary>
    Public Property DragIcon() As System.Drawing.Image
        Get
            Return GetExtenderProperty(Of System.Drawing.Image)("DragIcon")
        End Get
        Set(ByVal Value As System.Drawing.Image)
            Me.SetExtenderProperty("DragIcon", Value)
        End Set
    End Property

    Public Property DragMode() As VBRUN.DragModeConstants
        Get
            Return GetExtenderProperty(Of VBRUN.DragModeConstants)("DragMode")
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            Me.SetExtenderProperty("DragMode", Value)
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("Enabled")
        End Get
        Set(ByVal Value As Boolean)
            Me.SetExtenderProperty("Enabled", Value)
        End Set
    End Property

    Public Property Height() As Single
        Get
            Return GetExtenderProperty(Of Single)("Height")
        End Get
        Set(ByVal Value As Single)
            Me.SetExtenderProperty("Height", Value)
        End Set
    End Property

    Public Property HelpContextID() As Integer
        Get
            Return GetExtenderProperty(Of Integer)("HelpContextID")
        End Get
        Set(ByVal Value As Integer)
            Me.SetExtenderProperty("HelpContextID", Value)
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the control's own Index member; nothing in this class assigns an index.
    ''' </summary>
    Public Property Index() As Integer
        Get
            Return GetExtenderProperty(Of Integer)("Index")
        End Get
        Set(ByVal Value As Integer)
            Me.SetExtenderProperty("Index", Value)
        End Set
    End Property

    ''' <summary>
    ''' Set once in the constructor and never changed, which keeps the cache key and the forwarding
    ''' target the same object.
    ''' </summary>
    Private ReadOnly _innerControl As System.ComponentModel.Component
    Public ReadOnly Property InnerControl() As System.ComponentModel.Component
        Get
            Return _innerControl
        End Get
    End Property

    Public Property Left() As Single
        Get
            Return GetExtenderProperty(Of Single)("Left")
        End Get
        Set(ByVal Value As Single)
            Me.SetExtenderProperty("Left", Value)
        End Set
    End Property

    Public Property Name() As String
        Get
            Return GetExtenderProperty(Of String)("Name")
        End Get
        Set(ByVal Value As String)
            Me.SetExtenderProperty("Name", Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the wrapped component itself, the same object as InnerControl, not the extender.
    ''' </summary>
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me.InnerControl
        End Get
    End Property

    ''' <summary>
    ''' Forwards to the control's Parent member and is unrelated to EventInterceptor.Parent, which
    ''' holds the extender.
    ''' </summary>
    Public Property Parent() As Object
        Get
            Return GetExtenderProperty(Of Object)("Parent")
        End Get
        Set(ByVal Value As Object)
            Me.SetExtenderProperty("Parent", Value)
        End Set
    End Property

    Public Property TabIndex() As Integer
        Get
            Return GetExtenderProperty(Of Integer)("TabIndex")
        End Get
        Set(ByVal Value As Integer)
            Me.SetExtenderProperty("TabIndex", Value)
        End Set
    End Property

    Public Property TabStop() As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("TabStop")
        End Get
        Set(ByVal Value As Boolean)
            Me.SetExtenderProperty("TabStop", Value)
        End Set
    End Property

    ''' <summary>
    ''' Tag is typed as String here, so reading a non-string Tag relies on the cast in
    ''' GetExtenderProperty.
    ''' </summary>
    Public Property Tag() As String
        Get
            Return GetExtenderProperty(Of String)("Tag")
        End Get
        Set(ByVal Value As String)
            Me.SetExtenderProperty("Tag", Value)
        End Set
    End Property

    Public Property ToolTipText() As String
        Get
            Return GetExtenderProperty(Of String)("ToolTipText")
        End Get
        Set(ByVal Value As String)
            Me.SetExtenderProperty("ToolTipText", Value)
        End Set
    End Property

    Public Property Top() As Single
        Get
            Return GetExtenderProperty(Of Single)("Top")
        End Get
        Set(ByVal Value As Single)
            Me.SetExtenderProperty("Top", Value)
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("Visible")
        End Get
        Set(ByVal Value As Boolean)
            Me.SetExtenderProperty("Visible", Value)
        End Set
    End Property

    Public Property WhatsThisHelp() As Integer
        Get
            Return GetExtenderProperty(Of Integer)("WhatsThisHelp")
        End Get
        Set(ByVal Value As Integer)
            Me.SetExtenderProperty("WhatsThisHelp", Value)
        End Set
    End Property

    ''' <summary>
    ''' Like Left, Top and Height, the width is passed through without any change of units.
    ''' </summary>
    Public Property Width() As Single
        Get
            Return GetExtenderProperty(Of Single)("Width")
        End Get
        Set(ByVal Value As Single)
            Me.SetExtenderProperty("Width", Value)
        End Set
    End Property

#End Region
End Class
