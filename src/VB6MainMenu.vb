' Provides a VB6-style menu bar as a MenuStrip whose visibility changes also shift the form's
' layout. Visible keeps its own flag. When that flag changes at run time on a VB6Form,
' MoveControls shifts every control, every PowerPacks shape and every lightweight shape or line by
' the strip's height, and the form's Height changes by the same amount. UpdateVisible sets Visible
' from IsMenuBarVisible, so a bar with no visible items gets hidden and the layout moves up.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing

<VB6Object("VB.MainMenu", IgnoreMembers := "WindowList|NegotiatePosition", DefaultMember := "Enabled")> _
<ToolboxBitmap(GetType(MenuStrip))> _
<System.ComponentModel.DefaultEvent("Click")> _
Public Class VB6MainMenu
    Inherits MenuStrip

    ''' <summary>
    ''' Starts True; the getter returns this flag rather than MyBase.Visible, so it reports the last
    ''' value assigned, whatever the base control reports.
    ''' </summary>
    Private _visible As Boolean

    Public Sub New()
        _visible = True
    End Sub

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As MenuStrip

        Get
            ' Returns the strip itself, typed as MenuStrip, for code that needs the underlying
            ' WinForms control.
            Return Me
        End Get
    End Property

    <Category("Appearance")> _
    <DefaultValue(True)> _
    Public Overloads Property Visible() As Boolean
        Get
            Return _visible
        End Get

        Set(ByVal value As Boolean)
            ' Nothing happens when the value is unchanged, so repeated assignments never shift the
            ' controls twice.
            If _visible <> value Then
                _visible = value
                MyBase.Visible() = value

                If Not VB6Utils.IsDesignMode Then
                    Dim frm = TryCast(FindForm(), VB6Form)

                    If frm IsNot Nothing Then
                        ' Example: with a strip 24 pixels high, hiding gives deltaY = -24, so
                        ' every control moves up 24 and the form loses 24 of height; showing the
                        ' strip again reverses both.
                        Dim deltaY = If(value, Height, -1 * Height)

                        'HACK: Move all the controls so placement matches VB6
                        MoveControls(frm, deltaY)

                        'Resize the form to match VB6
                        frm.Height += deltaY
                        frm.Invalidate()
                    End If
                End If
            End If
        End Set
    End Property

    Public Overloads Shared Widening Operator CType(ByVal obj As VB6MainMenu) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MainMenu
        Return VB6Variant.ConvertToType(Of VB6MainMenu)(var)
    End Operator

    Private Sub MoveControls(ByVal frm As VB6Form, ByVal deltaY As Integer)
        For Each ctl As Control In frm.Controls
            ctl.Top += deltaY
            Dim typeName = ctl.[GetType]().FullName

            If typeName = "Microsoft.VisualBasic.PowerPacks.ShapeContainer" Then
                ' Shapes inside a PowerPacks ShapeContainer are not members of frm.Controls, so
                ' they are reached through the container's Shapes list, read and written by
                ' property name through GetProperty and SetProperty.
                Dim shapes = CType(GetProperty(ctl, "Shapes", Nothing), IList)

                For Each s As Object In shapes
                    Dim shpName = s.[GetType]().Name

                    If shpName = "VB6LinePP" Then
                        ' VB6LinePP shapes move by shifting both endpoints, Y1_ and Y2_; every
                        ' other shape has the Y of its Location shifted.
                        SetProperty(s, "Y1_", CInt(GetProperty(s, "Y1_", 0)) + deltaY)
                        SetProperty(s, "Y2_", CInt(GetProperty(s, "Y2_", 0)) + deltaY)
                    Else
                        Dim loc = CType(GetProperty(s, "Location", Point.Empty), Point)
                        loc.Y += deltaY
                        SetProperty(s, "Location", loc)
                    End If
                Next
            End If
        Next

        For Each lwc As VB6LightweightControl In frm.LightweightControls
            If (TypeOf lwc Is VB6Shape) Then
                Dim shp = CType(lwc, VB6Shape)
                shp.Top += deltaY
            Else
                ' Any lightweight control that is not a VB6Shape is cast to VB6Line, so any other
                ' kind in LightweightControls throws InvalidCastException here.
                Dim lin = CType(lwc, VB6Line)
                lin.Y1 += deltaY
                lin.Y2 += deltaY
            End If
        Next
    End Sub

    'Occurs when the form is shown, designer allows this event to fire
    Friend Sub UpdateVisible()
        If Not VB6Utils.IsDesignMode AndAlso FindForm() IsNot Nothing Then
            ' Assigning through the property rather than to _visible runs the setter, so the
            ' layout shifts only when the result differs from the current flag; because _visible
            ' starts True, a bar whose items are all hidden moves everything up once.
            Visible() = IsMenuBarVisible()
        End If
    End Sub

    'Return the Visible status when the form is shown
    Friend Function IsMenuBarVisible() As Boolean
        ' Returns True at the first visible item; an empty Items collection, or one where every
        ' item is hidden, gives False. VB6Menu items are cast first so that their own Visible
        ' member is the one checked.
        For Each item As ToolStripItem In Items
            If TypeOf item Is VB6Menu Then
                Dim mnu = CType(item, VB6Menu)
                If Not mnu.Visible Then Continue For
            Else
                If Not item.Visible Then Continue For
            End If

            Return True
        Next

        Return False
    End Function

End Class
