Imports System.ComponentModel
Imports System.Windows.Forms

<ToolboxItem(False), DefaultEvent("Click")>
Public Class VB6Placeholder
    Inherits ContainerControl
    Implements IVB6Control

    Public Sub New()
        Me.BackColor = Drawing.Color.Red
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6Placeholder) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Placeholder
        Return VB6Variant.ConvertToType(Of VB6Placeholder)(var)
    End Operator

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

End Class
