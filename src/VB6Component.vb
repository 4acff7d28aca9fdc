#If Not NO_VB6FRAMEWORK Then
''' ----------------------------------------------------------------------------
''' <summary>
''' Representa o controle OLE definido pela interface <see cref="IVB6Component"/>.
''' É o controle básico que todos os outros do formulário implementam.
''' </summary>
''' ----------------------------------------------------------------------------
<System.ComponentModel.ToolboxItem(False)>
Public Class VB6Component
    Inherits System.ComponentModel.Component
    Implements IVB6Component, IVB6HasParentForm

    Private _Tag As Object
    Private _name As String = ""
    ''' <summary>
    ''' Written only through the ParentForm setter, so Parent and ParentForm always return the same
    ''' reference. It stays Nothing until a form is assigned.
    ''' </summary>
    Private _parent As Object

    ''' <summary>
    ''' Hidden from the grid and from designer serialization because the value is never stored here;
    ''' VB6Utils.GetControlIndex computes it again on every read.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        <System.Diagnostics.DebuggerStepThrough()> Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    Public Property Name() As String Implements IVB6Component.Name
        <System.Diagnostics.DebuggerStepThrough()> Get
            Return Me._name
        End Get

        <System.Diagnostics.DebuggerStepThrough()> Set(ByVal Value As String)
            Me._name = Value
        End Set
    End Property

    ''' <summary> Nome do componente no designer. Equivale à propriedade Name. </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.ParenthesizePropertyName(True)>
    Public Property Name6() As String Implements IVB6HasParentForm.Name6
        <System.Diagnostics.DebuggerStepThrough()> Get
            ' Name6 keeps no value of its own and forwards to Name, so both always hold the same
            ' string.
            Return Me.Name
        End Get

        <System.Diagnostics.DebuggerStepThrough()> Set(ByVal value As String)
            Me.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Retorna uma referência ao próprio componente. Usado para compatibilidade com códigos VB6.
    ''' Obsoleto. Nas linguagens VB6 é usado para acessar componentes dinamicamente, mas não no .NET.
    ''' </summary>
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."),
     VB6Annotation(WarningID:=VB6WarningID.Object),
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
     System.ComponentModel.Browsable(False)>
    Public ReadOnly Property [Object]() As Object
        <System.Diagnostics.DebuggerStepThrough()> Get
            ' Always returns this same instance, so legacy code that reads .Object still gets the
            ' component.
            Return Me
        End Get
    End Property

    ''' <summary> Retorna uma referência ao formulário pai desse componente ou Nothing (Nil) </summary>
    ''' <remarks>O pai é configurado pela propriedade ParentForm</remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        <System.Diagnostics.DebuggerStepThrough()> Get
            Return Me._parent
        End Get
    End Property

    ''' <summary> Obtém ou configura o formulário pai desse componente ou Nothing (Nil) </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property ParentForm() As IVB6ComponentContainer Implements IVB6HasParentForm.ParentForm
        <System.Diagnostics.DebuggerStepThrough()> Get
            ' DirectCast, not TryCast: if _parent holds an object that does not implement
            ' IVB6ComponentContainer, this getter throws InvalidCastException.
            Return DirectCast(Me._parent, IVB6ComponentContainer)
        End Get
        <System.Diagnostics.DebuggerStepThrough()> Set(ByVal Value As IVB6ComponentContainer)
            ' Stores whatever VB6Utils.SetParentForm returns, which need not be Value itself.
            Me._parent = VB6Utils.SetParentForm(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' With a default of Nothing, the designer writes Tag to code only after it has been set.
    ''' </summary>
    <System.ComponentModel.Category("Misc")> <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.StringConverter)), System.ComponentModel.DefaultValue(CType(Nothing, String))>
    Public Property Tag() As Object
        <System.Diagnostics.DebuggerStepThrough()> Get
            Return Me._Tag
        End Get

        <System.Diagnostics.DebuggerStepThrough()> Set(ByVal Value As Object)
            Me._Tag = Value
        End Set
    End Property

End Class
#End If
