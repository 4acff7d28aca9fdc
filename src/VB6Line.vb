' Draws a straight line between (X1, Y1) and (X2, Y2), which are given in container units and
' converted to pixels only at drawing time. Changing any coordinate goes through the base class's
' InvalidateContainer. The base class's public Refresh supplies the Graphics used by the
' Refresh(Graphics) override here. That override picks the container that does the unit
' conversion, draws the segment with a pen built from the inherited border properties, and for
' thick lines caps both ends with filled circles.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms.Design
Imports System.Drawing.Drawing2D

<VB6Object("VB.Line", DefaultMember:="Visible"), ToolboxItem(True)> _
Public Class VB6Line
    Inherits VB6LightweightControl

    Public Shared Widening Operator CType(ByVal obj As VB6Line) As VBLibrary.VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Line)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VBLibrary.VB6Line
        Return VB6Variant.ConvertToType(Of VB6Line)(var)
    End Operator

    Protected Friend Overrides Sub Refresh(ByVal gr As Graphics)
        ' A line is not painted in design mode, when it is hidden, or when its border style is
        ' vbTransparent.
        If VB6Utils.IsDesignMode OrElse Not Me.Visible OrElse _
            Me.BorderStyle = VBRUN.BorderStyleConstants.vbTransparent Then Exit Sub

        Dim controlContainer As IVB6ControlContainer = VB6Utils.GetControlContainer(Me)
        ' A line sitting directly on a TabPage has no container found by GetControlContainer, so
        ' the page's parent is used when it is a VB6SSTab. Otherwise nothing is drawn.
        If controlContainer Is Nothing AndAlso TypeOf Me.GetNetContainer Is TabPage Then
            controlContainer = TryCast(Me.GetNetContainer.Parent, VB6SSTab)
            If controlContainer Is Nothing Then Exit Sub
        End If

        ' The locals shadow the coordinate properties, so Me. is required here to read the stored
        ' values in container units.
        Dim X1 As Integer = controlContainer.ToPixelsX(Me.X1, False)
        Dim Y1 As Integer = controlContainer.ToPixelsY(Me.Y1, False, False)
        Dim X2 As Integer = controlContainer.ToPixelsX(Me.X2, False)
        Dim Y2 As Integer = controlContainer.ToPixelsY(Me.Y2, False, False)

        Using borderPen As Pen = VB6Utils.CreatePen(Me.BorderColor, Me.BorderWidth, _
                                                    VB6Utils.VB6BorderStyleToNetDrawStyle(Me.BorderStyle), _
                                                    VBRUN.DrawModeConstants.vbBlackness, Nothing, _
                                                    VBRUN.FillStyleConstants.vbFSTransparent, LineCap.Flat)

            gr.DrawLine(borderPen, X1, Y1, X2, Y2)

            ' The pen has flat caps, so thick lines would end square. From width 3 up, a circle
            ' with diameter BorderWidth is centered on each endpoint. "/" yields a Double, so a
            ' width of 5 gives a radius of 2.5, and the circle spans X1-2.5 to X1+2.5.
            If Me.BorderWidth >= 3 Then
                Dim borderPenWidth As Single = CSng(Me.BorderWidth / 2)

                'Draw circles at both endpoints of the thick line
                Using endBrush As New SolidBrush(BorderColor)
                    gr.FillEllipse(endBrush, X1 - borderPenWidth, Y1 - borderPenWidth, CSng(BorderWidth), CSng(BorderWidth))
                    gr.FillEllipse(endBrush, X2 - borderPenWidth, Y2 - borderPenWidth, CSng(BorderWidth), CSng(BorderWidth))
                End Using
            End If
        End Using
    End Sub


#Region "Properties"

    <Localizable(True), Category("Layout")> _
    Public Property X1() As Single
        Get
            Return _x1
        End Get
        Set(ByVal Value As Single)
            ' An unchanged value causes no repaint; X2, Y1 and Y2 follow the same rule.
            If _x1 <> Value Then
                _x1 = Value

                Me.InvalidateContainer()
            End If
        End Set
    End Property
    Private _x1 As Single

    <Localizable(True), Category("Layout")> _
    Public Property X2() As Single
        Get
            Return _x2
        End Get
        Set(ByVal Value As Single)
            If _x2 <> Value Then
                _x2 = Value
                Me.InvalidateContainer()
            End If
        End Set
    End Property
    Private _x2 As Single

    <Localizable(True), Category("Layout")> _
    Public Property Y1() As Single
        Get
            Return _y1
        End Get
        Set(ByVal Value As Single)
            If _y1 <> Value Then
                _y1 = Value
                Me.InvalidateContainer()
            End If
        End Set
    End Property
    Private _y1 As Single

    <Localizable(True), Category("Layout")> _
    Public Property Y2() As Single
        Get
            Return _y2
        End Get
        Set(ByVal Value As Single)
            If _y2 <> Value Then
                _y2 = Value
                Me.InvalidateContainer()
            End If
        End Set
    End Property
    Private _y2 As Single

#End Region

End Class
