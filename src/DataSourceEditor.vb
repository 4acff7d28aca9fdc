' Shows a drop-down list of the container's controls that implement IVB6DataSource and returns the
' chosen one as the new value. EditValue fills the list and a name-to-object table, then
' preselects the bound control's current DataSource. It then blocks in DropDownControl until a
' selection change closes the drop-down through ValueChanged.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms

Public Class DataSourceEditor
    Inherits UITypeEditor
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If context Is Nothing OrElse provider Is Nothing Then
            Return MyBase.EditValue(context, provider, value)
        End If
        _editorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If _editorService Is Nothing Then Return MyBase.EditValue(context, provider, value)
        Dim bound As IVB6BoundControl = DirectCast(context.Instance, IVB6BoundControl)

        ' Each edit gets a fresh ListBox after the previous one is disposed; WithEvents rewires
        ' the SelectedValueChanged handler to the new instance.
        If _list IsNot Nothing Then _list.Dispose()
        _list = New ListBox()
        _candidates = New Hashtable()
        Dim counter As Integer = 0
        For Each obj As Component In context.Container.Components
            Dim comp As IVB6DataSource = TryCast(obj, IVB6DataSource)

            If comp IsNot Nothing AndAlso TypeOf obj Is Control Then
                Dim name As String = obj.ToString().Substring(0,
                    obj.ToString().IndexOf("["c) - 1)
                _candidates(name) = obj
                _list.Items.Add(name)
                If obj.Equals(bound.DataSource) Then
                    ' counter matches the list index because it advances only when an item is
                    ' added.
                    _list.SelectedIndex = counter
                End If
                counter += 1
            End If
        Next

        _editorService.DropDownControl(_list)
        ' Closing the drop-down without a selection keeps the current value.
        If _list.SelectedItem Is Nothing Then Return value
        Return _candidates(_list.SelectedItem.ToString())
    End Function

    Private WithEvents _list As ListBox

    Private Sub ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _list.SelectedValueChanged
        If _editorService IsNot Nothing Then _editorService.CloseDropDown()
    End Sub
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' Without a context the base style applies, so no drop-down button is offered.
        If context Is Nothing Then
            Return MyBase.GetEditStyle(context)
        End If
        Return UITypeEditorEditStyle.DropDown
    End Function

    Private _candidates As Hashtable
    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService
End Class
