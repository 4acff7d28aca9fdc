Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports VBLibrary.Events

''' <summary>
''' Executes timed events.
''' </summary>
<DefaultEvent("Timer")> _
<ToolboxBitmap(GetType(Timer))> _
<ToolboxItem(True)> _
<VB6Object("VB.Timer", _
           DefaultMember:="Enabled", _
           IgnoreMembers:="Left|Top", _
           DefaultPropertyValues:="Interval=0")> _
Public Class VB6Timer
    Inherits Timer
    Implements IVB6Component, _
               IVB6HasParentForm

    ''' <summary>
    ''' Occurs when a specified time interval has elapsed.
    ''' </summary>
    Public Event Timer As VB6EventHandler

    ''' <summary>
    ''' Used to fake the Enabled property (setting enabled always restarts the timer).
    ''' </summary>
    Private _enabled As Boolean = True

    ''' <summary>
    ''' If True then stop executing events.
    ''' </summary>
    Private _ignoreTimerEvents As Boolean

    ''' <summary>
    ''' Stores the Interval property.
    ''' </summary>
    Private _interval As Integer

    ''' <summary>
    ''' Internal storage for the name.
    ''' </summary>
    Private _name As String = ""

    ''' <summary>
    ''' Holds the value of the ParentForm property.
    ''' </summary>
    Private _parent As Object

#Region "Constructors"

    ''' <summary>
    ''' Passing the container lets the designer dispose this timer together with its form.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)
    End Sub

#End Region

    ''' <summary>
    ''' The base OnTick raises the Windows Forms Tick event first. The VB-style Timer event is
    ''' raised after it through the dispatcher.
    ''' </summary>
    Protected Overrides Sub OnTick(ByVal e As System.EventArgs)

        MyBase.OnTick(e)

        ' If a handler pumps messages, for example with DoEvents, ticks that arrive while it
        ' is still running are dropped, not nested.
        If Not _ignoreTimerEvents Then

            Try

                _ignoreTimerEvents = True

                VB6EventDispatcher.Raise(Me, "Timer")

            Finally

                ' Cleared in Finally so that an exception in a handler does not silence later
                ' ticks.
                _ignoreTimerEvents = False

            End Try

        End If

    End Sub

#Region "VB6 Conversion"

    Public Shared Widening Operator CType(ByVal obj As VB6Timer) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Timer
        Return VB6Variant.ConvertToType(Of VB6Timer)(var)
    End Operator

#End Region

    ''' <summary>
    ''' If Interval = 0 or Enabled = False then stop the timer, otherwise
    ''' enable the timer and set its interval.
    ''' </summary>
    Private Sub SetIntervalEnabled()

        ' Interval 0 means stopped, as in VB6. A 0 is never passed to MyBase.Interval, which
        ' rejects values below 1. Negative values still reach it.
        If _interval = 0 OrElse Not _enabled Then
            MyBase.Enabled = False
        Else
            ' The interval is applied before enabling, so the base timer starts with the new
            ' period.
            MyBase.Interval = _interval
            MyBase.Enabled = _enabled
        End If

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Indicates whether a control is responding to user-generated events.
    ''' </summary>
    ''' <value>Default value: True</value>
    ''' <returns>Boolean</returns>
    ''' <remarks>Provided for VB6 compatibility. Setting this property always restarts the timer.</remarks>
    <Category("Behavior"), _
    DefaultValue(True), _
    Localizable(True)> _
    Public Overloads Property Enabled As Boolean
        Get
            ' Returns the stored flag, not the base timer's state. It stays True while
            ' Interval is 0, even though the base timer is stopped.
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            ' Interval and Enabled are kept apart because the base timer runs only when both
            ' allow it. Either setter re-evaluates the pair.
            _enabled = value
            SetIntervalEnabled()
        End Set
    End Property

    ''' <summary>
    ''' Gets unique numeric identifier of an object in a control array.
    ''' </summary>
    ''' <value>Default value: (none)</value>
    ''' <returns>Integer</returns>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns/sets the time interval between Timer events. Only applies to Timer control.
    ''' </summary>
    ''' <value>Default value: 0</value>
    ''' <returns>Integer</returns>
    <Category("Behavior"), _
    DefaultValue(0), _
    Localizable(True)> _
    Public Overloads Property Interval() As Integer
        Get
            Return _interval
        End Get
        Set(ByVal value As Integer)
            _interval = value
            SetIntervalEnabled()
        End Set
    End Property

    ''' <summary>
    ''' Returns name used to IDENTIFY an object.
    ''' </summary>
    ''' <value>(none).</value>
    ''' <returns>String</returns>
    ''' <remarks>Read only at design time and returns the name used to identify a control on a form.
    ''' At run time, this property is read-only data and cannot be assigned a value.
    ''' To set values at runtime, use Name6.</remarks>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Name As String Implements IVB6Component.Name
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets name used in code to identify an object.
    ''' </summary>
    ''' <value>Default value: "Form", "MDIForm", "Form1", "Form2", and so on.</value>
    ''' <returns>String</returns>
    <ParenthesizePropertyName(True)> _
    Public Property Name6 As String Implements IVB6HasParentForm.Name6
        Get
            ' Name and Name6 share _name, so setting either one changes both.
            Return Name
        End Get
        Set(ByVal value As String)
            Name = value
        End Set
    End Property

    ''' <summary>
    ''' If this is a VB6 widget that inherits from a .NET control then 
    ''' this property returns the underlying .NET object; If this is a hosted VB6 control 
    ''' then this property returns an instance of the hosted VB6 control (not an instance
    ''' of the ActiveX control); If this class is a pure VB6 class then this property
    ''' returns Nothing.
    ''' </summary>
    ''' <value>(none).</value>
    ''' <returns>Object</returns>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject As Timer
        Get
            ' The class inherits Timer directly, so the underlying .NET object is this
            ' instance.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Returns the name of the parent object.
    ''' </summary>
    ''' <value>(none).</value>
    ''' <returns>Object</returns>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return _parent
        End Get
    End Property

    ''' <summary>
    ''' Returns an IVB6HasParentForm reference to this widget's parent form, or Nothing if
    ''' this widget does not have a parent form.
    ''' </summary>
    ''' <value>A reference to the parent form that contains this widget, or Nothing if
    ''' this widget does not have a parent form.</value>
    ''' <returns>IVB6ComponentContainer</returns>
    ''' <remarks>The ParentForm property is an extension of VB6 syntax and is not directly
    ''' supported by VB6 itself.  VB6 supports a Parent property (returned by the Parent property
    ''' here), but Parent returns a generic Object reference and not an actual IVB6ComponentContainer
    ''' interface.</remarks>
    <Browsable(False)> _
    Public Property ParentForm As IVB6ComponentContainer Implements IVB6HasParentForm.ParentForm
        Get
            ' Parent and ParentForm read the same field. DirectCast returns Nothing when no
            ' parent is set.
            Return DirectCast(_parent, IVB6ComponentContainer)
        End Get
        Set(value As IVB6ComponentContainer)
            ' Stores whatever SetParentForm returns, so Parent reflects that result and not
            ' necessarily the value that was assigned.
            _parent = VB6Utils.SetParentForm(Me, value)
        End Set
    End Property

#End Region

End Class
