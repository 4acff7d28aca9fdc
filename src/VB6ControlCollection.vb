Option Strict On

Imports System.ComponentModel

''' <summary>
''' Represents the class for the collection of controls of a form or usercontrol
''' </summary>
Public Class VB6ControlCollection
    Implements IEnumerable(Of Object)

    ''' <summary>
    ''' The parent control of this collection
    ''' </summary>
    Private ReadOnly _parent As Control
    ''' <summary>
    ''' The colletion of controls
    ''' </summary>
    Private _controls As List(Of Object)

    ''' <summary>
    ''' Initializes a new instance of the class
    ''' </summary>
    ''' <param name="parentControl">The parent of this control collection</param>
    Friend Sub New(ByVal parentControl As Control)
        Me._parent = parentControl
    End Sub

    ''' <summary>
    ''' Adds a new .NET control to the collection
    ''' </summary>
    ''' <param name="ctrl">The control to add</param>
    Public Sub Add(ByVal ctrl As Control) ' to be used internally
        Me.Parent.Controls.Add(ctrl)
        ' Clear the items so the control is added to the collection again.
        Me._controls = Nothing
    End Sub

    ''' <summary>
    ''' Adds a VB6 component to the collection or a .NET control
    ''' </summary>
    ''' <param name="typeName">A string with the ProgID name of the component, the .NET control class to use or the namespace qualified name of the control</param>
    ''' <param name="name">The name of the new VB6 component or .NET control</param>
    ''' <param name="container">Optional. The control that will host the new .NET control.</param>
    ''' <returns>The new VB6 component or .NET control</returns>
    Public Function Add(ByVal typeName As String, ByVal name As String, Optional ByVal container As Control = Nothing) As Component
        Dim netType As Type = Functions.ConvertTypeNameToNetType(typeName, Nothing, False)
        If netType Is Nothing Then
            ' Error 711 is raised for an unknown type and error 727 for a name already in the
            ' collection.
            Err.Raise(711, , $"Invalid class string.{vbCrLf}Looking for object with ProgID:{typeName}")
        ElseIf Me.GetControlByName(name) IsNot Nothing Then
            Err.Raise(727, , $"There is already a control with the name '{name}'")
        End If

        ' The False argument limits creation to a public parameterless constructor.
        Dim obj As Object = Activator.CreateInstance(netType, False)
        Dim ctl As Control = TryCast(obj, Control)
        If TypeOf obj Is ISupportInitialize Then CType(obj, ISupportInitialize).BeginInit()
        If TypeOf obj Is IVB6Component Then
            CType(obj, IVB6Component).Name = name
        ElseIf ctl IsNot Nothing Then
            ctl.Name = name
        End If
        If ctl Is Nothing Then
            If TypeOf obj Is IVB6HasParentForm Then _
                CType(obj, IVB6HasParentForm).ParentForm = TryCast(Me.Parent, IVB6ComponentContainer)
        Else
            ctl.Visible = False
            If container Is Nothing Then
                Me.Parent.Controls.Add(ctl)
            Else
                container.Controls.Add(ctl)
            End If
        End If
        If TypeOf obj Is ISupportInitialize Then CType(obj, ISupportInitialize).EndInit()
        ' This relies on ParentForm having been set above, which happens only when Parent is an
        ' IVB6ComponentContainer.
        If TypeOf obj Is VB6LightweightControl Then CType(obj, IVB6HasParentForm).ParentForm.Invalidate()

        ' Clear the items so the control is added to the collection again.
        Me._controls = Nothing

        Return CType(obj, Component)
    End Function

    ''' <summary>
    ''' Gets the VB6 component object or the .NET control with the specified name from the collection
    ''' </summary>
    ''' <param name="name">The name of the component</param>
    ''' <returns>The VB6 component or .NET control with the specified name, or Nothing if there is no component or control with the specified name in the collection</returns>
    Private Function GetControlByName(ByVal name As String) As Object
        Dim ctl As Control
        For Each c As Object In Me.GetControls()
            ctl = TryCast(c, Control)
            If ctl IsNot Nothing Then
                If Functions.EqualStrings(ctl.Name, name) Then Return ctl
            ElseIf TypeOf c Is IVB6Component AndAlso Functions.EqualStrings(CType(c, IVB6Component).Name, name) Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Gets the list of controls in the form
    ''' </summary>
    ''' <returns>The list of controls collected in the form</returns>
    Friend Function GetControls() As List(Of Object)
        ' The flattened list is built once and cached. Add and Remove clear the cache so the next
        ' access rebuilds it.
        If Me._controls Is Nothing Then Me._controls = Me.GetControls(Me.Parent)
        Return Me._controls
    End Function

    ''' <summary>
    ''' Gets the list of controls in the given parent control
    ''' </summary>
    ''' <param name="parentControl">The parent to look for controls</param>
    ''' <returns>The list of controls in the given parent</returns>
    Private Function GetControls(ByVal parentControl As Control) As List(Of Object)
        Dim controls As New List(Of Object)
        For Each ctl As Control In parentControl.Controls
            ' Skips a StatusStrip, ListView or ToolStrip named "X_Control" when a sibling named
            ' "X" exists. "_Control" is 8 characters, so "Grid_Control" is skipped when "Grid" is
            ' present. A missing key makes Controls.Item return Nothing.
            If (TypeOf ctl Is StatusStrip OrElse TypeOf ctl Is ListView OrElse TypeOf ctl Is ToolStrip) AndAlso
                ctl.Name.Length > 8 AndAlso ctl.Name.EndsWith("_Control") AndAlso
                 parentControl.Controls.Item(ctl.Name.Remove(ctl.Name.Length - 8)) IsNot Nothing Then Continue For ' Don't return the dinamically created items
            Dim isPPSC As Boolean = Functions.IsPPShapeContainer(ctl)
            ' MdiClient, TabPage and shape containers are not listed themselves, but their
            ' contents may be added below.
            If Not TypeOf ctl Is MdiClient AndAlso _
                Not TypeOf ctl Is TabPage AndAlso Not isPPSC Then
                controls.Add(ctl)
            End If
            If TypeOf ctl Is VB6SSTab Then
                ' The contents of an SSTab are read from OriginalTabPages, not from its own child
                ' controls.
                For Each tp As TabPage In DirectCast(ctl, VB6SSTab).OriginalTabPages
                    controls.AddRange(Me.GetControls(tp))
                Next
            ElseIf TypeOf ctl Is IVB6HasChildControls Then
                Dim childCtrls As IEnumerable(Of Object) = DirectCast(ctl, IVB6HasChildControls).GetContainedControls
                If childCtrls IsNot Nothing Then controls.AddRange(childCtrls)
            ElseIf isPPSC Then
                Dim l As IList = CType(Functions.GetProperty(ctl, "Shapes", Nothing), IList)
                For Each c As Object In l
                    controls.Add(c)
                Next
            ElseIf TypeOf ctl Is IVB6ControlContainer AndAlso Not TypeOf ctl Is VB6UserControl Then
                controls.AddRange(Me.GetControls(ctl))
            ElseIf ctl.HasChildren AndAlso Not ctl.GetType().FullName.StartsWith(ExternalObjectsHelpers.LibraryNamespace) Then
                controls.AddRange(Me.GetControls(ctl))
            ElseIf TypeOf ctl Is VB6MainMenu AndAlso TypeOf parentControl Is UserControl Then
                controls.AddRange(Me.GetMenuItems(CType(ctl, VB6MainMenu)))
                ' Inside a UserControl, the menu items take the place of the main menu itself.
                controls.Remove(ctl)
            End If
        Next

        Dim frm As VB6Form = TryCast(parentControl, VB6Form)
        If frm IsNot Nothing Then
            ' Components come after all controls, and the main menu is replaced by its items,
            ' flattened depth-first. Positional Item and Remove depend on this order.
            For Each comp As Component In frm.Components6
                controls.Add(comp)
            Next

            Dim mainmenu As VB6MainMenu = TryCast(frm.MainMenuStrip, VB6MainMenu)
            If mainmenu IsNot Nothing Then
                controls.Remove(mainmenu)
                controls.AddRange(Me.GetMenuItems(mainmenu))
            End If
        End If

        Return controls
    End Function

    ''' <summary>
    ''' Gets the enunerator for the collection of controls of the form
    ''' </summary>
    ''' <returns>The enumerator</returns>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me.GetEnumerator1
    End Function

    ''' <summary>
    ''' Gets the enunerator for the collection of controls of the form
    ''' </summary>
    ''' <returns>The enumerator</returns>
    Private Function GetEnumerator1() As IEnumerator(Of Object) Implements IEnumerable(Of Object).GetEnumerator
        Return Me.GetControls.GetEnumerator
    End Function

    ''' <summary>
    ''' Gets the menu items in the mainMenu control
    ''' </summary>
    ''' <param name="mainMenu">The main menu of the form</param>
    ''' <returns>The list of menu items of this form</returns>
    Private Function GetMenuItems(ByVal mainMenu As VB6MainMenu) As List(Of Object)
        Dim menus As New List(Of Object)
        For Each item As Object In mainMenu.Items
            menus.Add(item)
            Dim vbm As VB6Menu = TryCast(item, VB6Menu)
            If vbm IsNot Nothing Then
                Dim subMenuItems As List(Of Object) = Me.GetMenuItems(vbm)
                menus.AddRange(subMenuItems)
            End If
        Next
        Return menus
    End Function

    ''' <summary>
    ''' Gets the list of ToolStripItem that are submenus of the given parent
    ''' </summary>
    ''' <param name="subMenu">The parent of the submenus</param>
    ''' <returns>The list of submenus of the given parent</returns>
    Private Function GetMenuItems(ByVal subMenu As VB6Menu) As List(Of Object)
        Dim menus As New List(Of Object)
        For Each item As Object In subMenu.DropDownItems
            menus.Add(item)
            Dim vbm As VB6Menu = TryCast(item, VB6Menu)
            If vbm IsNot Nothing Then
                Dim subMenuItems As List(Of Object) = Me.GetMenuItems(vbm)
                menus.AddRange(subMenuItems)
            End If
        Next
        Return menus
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6ControlCollection) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ControlCollection)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ControlCollection
        Return VB6Variant.ConvertToType(Of VB6ControlCollection)(var)
    End Operator

    ''' <summary>
    ''' Removes the control with the specified index
    ''' </summary>
    ''' <param name="index">The index of the control to remove</param>
    Public Sub Remove(ByVal index As Integer)
        ' The index is a zero-based position in the flattened list built by GetControls.
        Me.RemoveComponent(CType(Me(index), Component))
    End Sub

    ''' <summary>
    ''' Removes the control with the specified name
    ''' </summary>
    ''' <param name="name">The name of the control to remove</param>
    Public Sub Remove(ByVal name As String)
        Me.RemoveComponent(CType(Me(name), Component))
    End Sub

    ''' <summary>
    ''' Removes a Control or component
    ''' </summary>
    ''' <param name="comp">The component to remove</param>
    Private Sub RemoveComponent(ByVal comp As Component)
        Dim c As Control = TryCast(comp, Control)
        If c IsNot Nothing Then
            ' The form is captured before removal, because afterwards the control no longer has it
            ' as an ancestor.
            Dim f As Form = c.FindForm
            c.Parent.Controls.Remove(c)
            If c.HasChildren AndAlso f IsNot Nothing Then f.Refresh()
        ElseIf TypeOf comp Is IVB6HasParentForm Then
            Dim frm As IVB6ComponentContainer = CType(comp, IVB6HasParentForm).ParentForm
            frm.Components6.Remove(comp)
            If TypeOf comp Is VB6LightweightControl Then frm.Invalidate()
        End If
        Me._controls = Nothing
    End Sub

    ''' <summary>
    ''' Gets the number of controls in the form
    ''' </summary>
    ReadOnly Property Count As Integer
        Get
            ' Reading Count builds the cache if it is empty.
            Return Me.GetControls.Count
        End Get
    End Property

    ''' <summary>
    ''' Gets the control or component with the specified index or name
    ''' </summary>
    ''' <param name="index">The name or the index of the control to find</param>
    ''' <returns>The control, component or control array with the given name or control or element with the given index</returns>
    <System.Runtime.InteropServices.DispId(0)>
    Default ReadOnly Property Item(index As Object) As Object
        Get
            ' According to the parameter passed, gets a name or an index
            If TypeOf index Is String Then
                ' Strings are looked up by name. Any other value is converted with CInt and used
                ' as a position.
                Return Me.Item(CStr(index))
            Else
                Return Me.Item(CInt(index))
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets the control or component with the specified index within the collection
    ''' </summary>
    ''' <param name="index">The index of the control to find</param>
    ''' <returns>The control, component or control array element within the specified index of the collection</returns>
    <System.Runtime.InteropServices.DispId(0)>
    Default ReadOnly Property Item(index As Integer) As Object
        Get
            ' A position outside the list makes List throw ArgumentOutOfRangeException.
            Return Me.GetControls()(index)
        End Get
    End Property

    ''' <summary>
    ''' Gets the component or control with the specified name
    ''' </summary>
    ''' <param name="name">The name of the control to find</param>
    ''' <returns>The component or control with the given name</returns>
    <System.Runtime.InteropServices.DispId(0)>
    Default ReadOnly Property Item(name As String) As Object
        Get
            Dim found As Object = Me.GetControlByName(name)
            If found Is Nothing Then _
                Err.Raise(730, , $"Control '{name}' not found")
            Return found
        End Get
    End Property

    ''' <summary>
    ''' Gets the control array element with the given index and name
    ''' </summary>
    ''' <param name="name">The name of the control array</param>
    ''' <param name="index">The index of the control or component within the control array</param>
    ''' <returns>The control or component that matches the given name and index</returns>
    <System.Runtime.InteropServices.DispId(0)>
    Default ReadOnly Property Item(name As String, index As Integer) As Object
        Get
            ' A negative index raises 344, and no match raises 340.
            If index < 0 Then
                Err.Raise(344, , "Must specify index for object array")
            End If
            For Each obj As Object In Me.GetControls
                Dim ctl As IVB6Control = TryCast(obj, IVB6Control)
                ' Element names are the array name plus a 4-character suffix. "List_007" minus 4
                ' characters matches "List".
                If ctl IsNot Nothing AndAlso ctl.Index = index AndAlso ctl.Name.Length > 4 AndAlso
                    Functions.EqualStrings(ctl.Name.Remove(ctl.Name.Length - 4), name) Then Return ctl
            Next

            Err.Raise(340, , $"Control array element '{name}' doesn't exist")
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gets the parent control of this collection
    ''' </summary>
    Friend ReadOnly Property Parent As Control
        Get
            Return Me._parent
        End Get
    End Property

End Class
