' Designer-style component: the container constructor chains to the parameterless one, which runs
' InitializeComponent, then adds itself to any non-null container.
Imports System.ComponentModel

Partial Friend Class VB6ControlArray
    Inherits Component

    <DebuggerNonUserCode()> _
    Public Sub New(ByVal container As IContainer)
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

End Class
