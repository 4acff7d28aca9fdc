Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports VBLibrary.Events

''' <summary>
''' This class emulates the VB6 Control Arrays
''' </summary>
''' <typeparam name="T">The type of control</typeparam>
Public Class VB6ControlArray(Of T As IVB6Component)
    Implements IEnumerable(Of T)

    ''' <summary>
    ''' Raised when the focus enters one of the controls of this control array.
    ''' </summary>
    Public Event Enter As VB6ByrefShortEventHandler

    ''' <summary>
    ''' Raised when the focus leaves one of the controls of this control array.
    ''' </summary>
    Public Event Leave As VB6ByrefShortEventHandler

    ''' <summary>
    ''' The collection of controls in this control array
    ''' </summary>
    Protected ReadOnly Controls As New SortedDictionary(Of Short, T)
    ''' <summary>
    ''' The collection of controls designed at design time of this control array
    ''' </summary>
    Protected ReadOnly DesignTimeControlIndices As New List(Of Short)
    ''' <summary>
    ''' The first element of this control array
    ''' </summary>
    Protected ReadOnly FirstElement As T

    ''' <summary>
    ''' Initializes a new instance of the class
    ''' </summary>
    ''' <param name="elements">The controls to insert in the control array</param>
    Public Sub New(ByVal ParamArray elements() As T)
        ' A repeated Index makes SortedDictionary.Add throw ArgumentException. Every element
        ' passed here is recorded as design-time, so Unload refuses it later.
        For Each ctl As T In elements
            Me.Controls.Add(ctl.Index, ctl)
            Me.DesignTimeControlIndices.Add(ctl.Index)
            Me.RegisterEvents(ctl)
        Next

        ' FirstElement is the element with the lowest index, not the first argument passed. With
        ' no elements, LBound reads index 0 of an empty array and throws, so at least one element
        ' is required.
        Me.FirstElement = Me.Controls(Me.LBound)
        Me._name = VB6Utils.GetControlName(Me.FirstElement)
    End Sub

    ''' <summary>
    ''' Checks if the given control is in this control array
    ''' </summary>
    ''' <param name="control">The control to check</param>
    ''' <returns>Whether the control is in this control array or not</returns>
    Public Function Contains(ByVal control As T) As Boolean
        ' A negative index is never in the array. A stored element with the same index still fails
        ' unless it Equals the given control.
        If control.Index >= 0 Then
            Dim ctl As T = Nothing
            If Me.Controls.TryGetValue(control.Index, ctl) Then Return ctl.Equals(control)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Handles the Enter event of the controls in this control array
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">The event arguments</param>
    Private Sub Control_Enter(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctl As IVB6Control = TryCast(sender, IVB6Control)
        If ctl IsNot Nothing Then RaiseEvent Enter(ctl.Index)
    End Sub

    ''' <summary>
    ''' Handles the Leave event of the controls in this control array
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">The event arguments</param>
    Private Sub Control_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctl As IVB6Control = TryCast(sender, IVB6Control)
        If ctl IsNot Nothing Then RaiseEvent Leave(ctl.Index)
    End Sub

    ''' <summary>
    ''' Gets the enunerator for the collection of elements in this control array
    ''' </summary>
    ''' <returns>The enumerator</returns>
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        ' SortedDictionary enumerates in ascending index order, whatever order elements were
        ' loaded in.
        Return Me.Controls.Values.GetEnumerator
    End Function

    ''' <summary>
    ''' Gets the enunerator for the collection of elements in this control array
    ''' </summary>
    ''' <returns>The enumerator</returns>
    Public Function GetEnumerator2() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me.GetEnumerator
    End Function

    ''' <summary>
    ''' Gets the control with the specified index from this control array
    ''' </summary>
    ''' <param name="index">The index of the control to find</param>
    ''' <returns>The found control or Nothing if not found</returns>
    Public Function Item(ByVal index As Integer) As T
        Dim found As T = Nothing
        ' CShort throws OverflowException for values outside -32768 to 32767. A missing index
        ' raises error 340 instead of returning Nothing.
        If Not Me.Controls.TryGetValue(CShort(index), found) Then
            Err.Raise(340, , $"Control array element '{index}' doesn't exist")
        Else
            Return found
        End If
    End Function

    ''' <summary>
    ''' Gets the control with the specified index from this control array
    ''' </summary>
    ''' <param name="index">The index of the control to find</param>
    ''' <returns>The found control or Nothing if not found</returns>
    Public Function Item(ByVal index As Object) As T
        Return Me.Item(CShort(index))
    End Function

    ''' <summary>
    ''' Gets the lower bound of the indexes of this control array
    ''' </summary>
    ''' <returns>The lower bound value</returns>
    Public Function LBound() As Short
        Dim temparr(0 To Me.Controls.Count - 1) As Short
        Me.Controls.Keys.CopyTo(temparr, 0)
        Return temparr(0)
    End Function

    ''' <summary>
    ''' Loads a new control to the control array with the specified index
    ''' </summary>
    ''' <param name="index">The index of the new control</param>
    Public Sub Load(ByVal index As Integer)
        If Me.Controls.ContainsKey(CShort(index)) Then Err.Raise(360, , "Object already loaded")
        Dim container As IVB6ComponentContainer
        Dim newControl As T
        Dim h As Integer = -1

        ' A constructor taking IContainer is preferred so the new component joins the same
        ' components container as the first element.
        If GetType(T).GetConstructor(New Type() {GetType(IContainer)}) IsNot Nothing Then
            container = VB6Utils.GetComponentContainer(Me.FirstElement)
            newControl = CType(Activator.CreateInstance(GetType(T), container.ComponentsNET), T)
        ElseIf GetType(T).GetConstructor(New Type() {}) IsNot Nothing Then
            newControl = CType(Activator.CreateInstance(GetType(T)), T)
        Else
            Throw New Exception("Unable to find the constructor")
        End If
        ' For example, Name "List" and index 7 give "List_007". Indices 0 to 999 always give a
        ' three-digit suffix, which the two-argument Item lookup in VB6ControlCollection relies
        ' on.
        newControl.Name = $"{Me.Name}_{index:000}"

        Me.Controls.Add(CShort(index), newControl)
        Me.RegisterEvents(newControl)

        ' BeginInit runs after the element is stored and wired, and EndInit only after all
        ' properties are copied and the control is placed.
        If TypeOf newControl Is ISupportInitialize Then CType(newControl, ISupportInitialize).BeginInit()

        If TypeOf Me.FirstElement Is VB6Menu Then
            Dim firstElementMenu As VB6Menu = TryCast(Me.FirstElement, VB6Menu)
            Dim newControlMenu As ToolStripMenuItem = TryCast(newControl, ToolStripMenuItem)
            ' Handle a menu item control array
            ' Count the elements
            Dim C As ToolStrip = firstElementMenu.Owner
            ' The first element must be owned by a ToolStrip, either directly or through its
            ' Separator; otherwise C stays Nothing and the scan fails.
            If C Is Nothing AndAlso firstElementMenu.Separator IsNot Nothing Then C = firstElementMenu.Separator.Owner
            For i As Integer = 0 To C.Items.Count - 1
                Dim ctl As ToolStripItem = C.Items.Item(i)
                Dim ctl2 As VB6Menu = TryCast(ctl, VB6Menu)
                If TypeOf ctl Is ToolStripSeparator Then ctl2 = TryCast(ctl.Tag, VB6Menu)
                ' Finds where the new menu belongs. h ends at the owner position of the last
                ' element of this array whose Index is at most the new index; a separator counts
                ' when its Tag is such a menu. The scan stops at the first higher index or at the
                ' first unrelated item after a match. Example: indices 0, 1 and 3 at positions 4,
                ' 5 and 6; loading 2 leaves h = 5, and the item is inserted at 6.
                If ctl2 IsNot Nothing AndAlso Functions.EqualStrings(VB6Utils.GetControlName(ctl2), Me.Name) Then
                    If ctl2.Index > index Then Exit For
                    h = i
                ElseIf h > -1 Then
                    Exit For
                End If
            Next

            If h >= 0 Then
                C.Items.Insert(h + 1, newControlMenu)
            Else
                ' No element of this array was found in the owner, so the new item goes to the
                ' end.
                C.Items.Add(newControlMenu)
            End If

            ' Copy the properties
            VB6Utils.CopyProperties(Me.FirstElement, newControl, "*nonbrowsable*")
        Else
            Dim copyableControl As IVB6CopyProperties = TryCast(newControl, IVB6CopyProperties)
            If copyableControl IsNot Nothing Then
                ' Custom copy properties
                copyableControl.CopyFrom(Me.FirstElement)
            Else
                VB6Utils.CopyProperties(Me.FirstElement, newControl, "*nonbrowsable*")
            End If

            If TypeOf newControl Is Control Then
                ' Insert the new control to the form
                Dim newControlControl As Control = TryCast(newControl, Control)
                ' The new control is placed in the same parent as the first element, so the first
                ' element must be a Control with a non-null Parent.
                TryCast(Me.FirstElement, Control).Parent.Controls.Add(newControlControl)
            End If
            ' Hide it
            Functions.SetProperty(newControl, "Visible", False)

            If TypeOf Me.FirstElement Is IVB6ControlContainer Then
                Functions.SetProperty(newControl, "ScaleWidth", Functions.GetProperty(Me.FirstElement, "ScaleWidth", 0.0F))
                Functions.SetProperty(newControl, "ScaleHeight", Functions.GetProperty(Me.FirstElement, "ScaleHeight", 0.0F))
            End If
        End If

        If TypeOf newControl Is ISupportInitialize Then CType(newControl, ISupportInitialize).EndInit()

        If TypeOf newControl Is VB6LightweightControl Then
            ' Resets the parent's LightweightControls and repaints it so the new element is drawn.
            container = CType(Me.Parent, IVB6ComponentContainer)
            container.LightweightControls = Nothing
            container.Invalidate()
        End If
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6ControlArray(Of T)) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ControlArray(Of T))(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ControlArray(Of T)
        Return VB6Variant.ConvertToType(Of VB6ControlArray(Of T))(var)
    End Operator

    ''' <summary>
    ''' Registers the events of the specified control
    ''' </summary>
    ''' <param name="element">The control to handle the events</param>
    Private Sub RegisterEvents(ByVal element As T)
        Dim ctl As Control = TryCast(element, Control)
        If ctl IsNot Nothing Then
            AddHandler ctl.Enter, AddressOf Control_Enter
            AddHandler ctl.Leave, AddressOf Control_Leave
        End If
    End Sub

    ''' <summary>
    ''' Gets the upper bound of the indices of this control array
    ''' </summary>
    ''' <returns>The upper bound value</returns>
    Public Function UBound() As Short
        ' Keys are sorted, so the last copied key is the highest index. An empty array throws
        ' here.
        Dim temparr(0 To Me.Controls.Count - 1) As Short
        Me.Controls.Keys.CopyTo(temparr, 0)
        Return temparr(temparr.Length - 1)
    End Function

    ''' <summary>
    ''' Unloads a control
    ''' </summary>
    ''' <param name="index">The index of the control to unload</param>
    Public Sub Unload(ByVal index As Integer)
        ' Item raises error 340 for a missing index before the design-time check runs.
        Dim ctl As T = Me.Item(index)
        If Me.DesignTimeControlIndices.Contains(CShort(index)) Then _
            Err.Raise(362, , "Can't unload controls loaded at design time")
        Me.Controls.Remove(CShort(index))
        Me.UnregisterEvents(ctl)

        If TypeOf ctl Is Control Then
            Dim con As Control = TryCast(ctl, Control)
            Dim frm As Form = con.FindForm
            con.Parent.Controls.Remove(con)
            ' Refresh the form if necessary
            If con.HasChildren Then
                ' The form is refreshed only when the removed control had children.
                If frm IsNot Nothing Then frm.Refresh()
            End If
            con.Dispose()
        ElseIf TypeOf ctl Is VB6Menu Then
            Dim menu As VB6Menu = TryCast(ctl, VB6Menu)
            ' A menu shown through a separator is removed by removing that separator from its
            ' owner.
            If menu.Separator IsNot Nothing Then
                menu.Separator.Owner.Items.Remove(menu.Separator)
            Else
                menu.Owner.Items.Remove(menu)
            End If
        Else
            Dim c As Component = TryCast(ctl, Component)
            Dim hpf As IVB6HasParentForm = TryCast(ctl, IVB6HasParentForm)
            ' Any exception here is swallowed, including the one thrown when the element is not a
            ' Component, so unloading continues.
            Try
                If c.Container IsNot Nothing Then c.Container.Remove(c)
            Catch
            End Try

            Dim lwc As VB6LightweightControl = TryCast(ctl, VB6LightweightControl)
            If lwc IsNot Nothing AndAlso hpf IsNot Nothing AndAlso hpf.ParentForm IsNot Nothing Then
                hpf.ParentForm.LightweightControls.Remove(lwc)
                hpf.ParentForm.Components6.Remove(lwc)
                hpf.ParentForm.Invalidate()
            End If
            If hpf IsNot Nothing Then hpf.ParentForm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Unregisters the events of the specified control
    ''' </summary>
    ''' <param name="element">The control to unregister the events</param>
    Private Sub UnregisterEvents(ByVal element As T)
        Dim ctl As Control = TryCast(element, Control)
        If ctl IsNot Nothing Then
            ' Removal matches the handlers added in RegisterEvents because target and method are
            ' the same.
            RemoveHandler ctl.Enter, AddressOf Control_Enter
            RemoveHandler ctl.Leave, AddressOf Control_Leave
        End If
    End Sub

    ''' <summary>
    ''' Gets the control with the specified index from this control array
    ''' </summary>
    ''' <param name="index">The index of the control to find</param>
    ''' <returns>The found control or Nothing if not found</returns>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Default Public ReadOnly Property _Default(index As Integer) As T
        Get
            Return Item(index)
        End Get
    End Property

    ''' <summary>
    ''' Gets the control with the specified index from this control array
    ''' </summary>
    ''' <param name="index">The index of the control to find</param>
    ''' <returns>The found control or Nothing if not found</returns>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Default Public ReadOnly Property _Default(index As Object) As T
        Get
            Return Item(CShort(index))
        End Get
    End Property

    ''' <summary>
    ''' Gets the number of controls in this control array
    ''' </summary>
    ReadOnly Property Count As Short
        Get
            Return CShort(Me.Controls.Count)
        End Get
    End Property

    Private _name As String
    ''' <summary>
    ''' Gets or sets the name of the control array
    ''' </summary>
    Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the parent original control container of this control array
    ''' </summary>
    ReadOnly Property Parent As Object
        Get
            Return Me.FirstElement.Parent
        End Get
    End Property

End Class
