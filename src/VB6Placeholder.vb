Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Keeps the class out of the designer toolbox and makes Click the event the designer wires up on
''' double-click. Nearly every IVB6Control member below only forwards to a VB6Utils helper, passing
''' this control.
''' </summary>
<ToolboxItem(False), DefaultEvent("Click")>
Public Class VB6Placeholder
    Inherits ContainerControl
    Implements IVB6Control

    Public Sub New()
        ' A red background makes each placeholder stand out on a form, at design time and at run
        ' time alike.
        Me.BackColor = Drawing.Color.Red
    End Sub

    ''' <summary>
    ''' These widening conversions let a placeholder be assigned to a VB6Variant, or from one,
    ''' without an explicit cast. Both directions go through VB6Variant's generic helpers.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6Placeholder) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Placeholder
        Return VB6Variant.ConvertToType(Of VB6Placeholder)(var)
    End Operator

    ''' <summary>
    ''' Browsable(False) with Hidden serialization keeps the property out of the property grid and
    ''' out of designer-generated code. This matters because its value is resolved at run time by
    ''' VB6Utils rather than stored.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base Name so the member can implement IVB6Control.Name. Reads and writes go
    ''' straight to the base control.
    ''' </summary>
    Public Overloads Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Overloads Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Shadows the inherited Integer Left with a Single. The generic VB6Utils helpers receive the
    ''' concrete type, and Top, Height and Width follow the same pattern.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Of VB6Placeholder)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Of VB6Placeholder)(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Of VB6Placeholder)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Of VB6Placeholder)(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Of VB6Placeholder)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Of VB6Placeholder)(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain auto-property, and the designer omits it while it is 0. ShowWhatsThis
    ''' reads it together with WhatsThisHelpID.
    ''' </summary>
    <Category("Help"), DefaultValue(0)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID

    ''' <summary>
    ''' The tooltip text is not held in this control; both get and set go through VB6Utils.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Category("Help"), DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Of VB6Placeholder)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Of VB6Placeholder)(Me, value)
        End Set
    End Property

    ''' <summary>The placeholder is no IClassicDragDrop, so there is nothing to drag.</summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
    End Sub

    ''' <summary>
    ''' An omitted argument arrives as Single.MinValue. So Move(120) hands VB6Utils.Move the value
    ''' 120 followed by three Single.MinValue values, which differs from an explicit 0.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' Reading Handle creates the window handle if it does not yet exist. The help file comes
        ' from VB6Methods.App6, and both help IDs are passed alongside it.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        ' The position argument, 0 unless given, is passed through to VB6Utils.ZOrder unchanged.
        VB6Utils.ZOrder(Me, position)
    End Sub

End Class
