' Exposes VB6-style ambient properties for a VB6UserControl by reading them from a container
' control and from the current culture. The constructor installs a new Form as a placeholder
' container, so the container-backed properties have a control to read before SetContainer
' supplies the real one. Because _container is declared WithEvents, each SetContainer assignment
' moves the BackColorChanged, FontChanged and ForeColorChanged handlers to the new control, and
' those handlers raise AmbientChanged with the property name. Properties that a container may
' lack, such as AcceptButton, RightToLeft or ScaleMode, are read through reflection with a
' fallback value instead of through a typed call.
#Region " Imports "

Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms

Imports VBLibrary.Events

#End Region
#Region " VB6AmbientProperties Class "
<VB6Object("VBRUN.AmbientProperties")> _
Public Class VB6AmbientProperties

#Region " Events "
    ''' <summary>
    ''' Raised with the name of the ambient property that changed on the container: "BackColor",
    ''' "Font" or "ForeColor".
    ''' </summary>
    Public Event AmbientChanged As VB6ByrefStringEventHandler
#End Region

#Region " Friends "

    Friend Sub New(ByVal control As VB6UserControl)
        Me._control = control
        ' Placeholder container. BackColor, Font and ForeColor read from this Form until
        ' SetContainer replaces it, and the change handlers are attached to it in the meantime.
        Me._container = New Form
    End Sub

    Friend Sub SetContainer(ByVal value As Control)
        ' Assigning the WithEvents field detaches the change handlers from the previous container
        ' and attaches them to value, so AmbientChanged follows only the newest container.
        Me._container = value
    End Sub

    Friend Sub SetUserMode(ByVal value As Boolean)
        ' UserMode stays False until this is called.
        Me._userMode = value
    End Sub

#End Region

#Region " Private "

    Private WithEvents _container As Control
    Private _control As VB6UserControl
    Private _userMode As Boolean

#End Region

#Region " Methods "

    Private Sub Container_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _container.BackColorChanged
        RaiseEvent AmbientChanged("BackColor")
    End Sub

    Private Sub Container_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _container.FontChanged
        RaiseEvent AmbientChanged("Font")
    End Sub

    Private Sub Container_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _container.ForeColorChanged
        RaiseEvent AmbientChanged("ForeColor")
    End Sub

    ''' <summary>
    ''' Looks the property up by name on the container's runtime type, so any control class that
    ''' declares it works. Returns defaultValue when the property does not exist, and also when
    ''' reading it or converting it to T throws.
    ''' </summary>
    Private Function GetContainerProperty(Of T)(ByVal propertyName As String, ByVal defaultValue As T) As T
        Try
            Dim value As System.Reflection.PropertyInfo = _container.GetType().GetProperty(propertyName)
            If value Is Nothing Then
                Return defaultValue
            End If
            Return CType(value.GetValue(_container, Nothing), T)
        Catch
            Return defaultValue
        End Try
    End Function

#End Region

#Region " Operators "

    Public Shared Widening Operator CType(ByVal obj As VB6AmbientProperties) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ''' <summary>
    ''' Together with the operator above, this lets the object be assigned to and from a VB6Variant.
    ''' This direction goes through ConvertToType, which reports ObjectRequired or TypeMismatch
    ''' through VB6Errors for Null or unconvertible content.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6AmbientProperties
        Return VB6Variant.ConvertToType(Of VB6AmbientProperties)(var)
    End Operator

#End Region

#Region " Properties "

    Public ReadOnly Property BackColor() As Color
        Get
            ' Read directly from the container, so before SetContainer this is the placeholder
            ' Form's colour.
            Return _container.BackColor
        End Get
    End Property

    Public ReadOnly Property DisplayAsDefault() As Boolean
        Get
            ' A container without an AcceptButton property, or one whose accept button is unset,
            ' yields Nothing here, and Equals then gives False.
            Dim defaultControl As Control = GetContainerProperty(Of Control)("AcceptButton", Nothing)
            Return _control.Equals(defaultControl)
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            ' Comes from the control's own Name, not from the container.
            Return _control.Name
        End Get
    End Property

    Public ReadOnly Property Font() As Font
        Get
            Return _container.Font
        End Get
    End Property

    Public ReadOnly Property ForeColor() As Color
        Get
            Return _container.ForeColor
        End Get
    End Property

    Public ReadOnly Property LocaleID() As Integer
        Get
            ' Taken from the thread's current UI culture rather than from the container; for
            ' example, en-US gives 1033.
            Return CultureInfo.CurrentUICulture.LCID
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_MessageReflect)> _
    <Obsolete("A propriedade MessageReflect não é suportada e sempre retorna False.")> _
    Public ReadOnly Property MessageReflect() As Boolean
        Get
            Return False
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_Palette)> _
    <Obsolete("A propriedade Palette não é suportada e sempre retorna Nothing.")> _
    Public ReadOnly Property Palette() As Image
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property RightToLeft() As Boolean
        Get
            Return GetContainerProperty("RightToLeft", False)
        End Get
    End Property

    Public ReadOnly Property ScaleUnits() As String
        Get
            ' vbTwips is used when the container has no ScaleMode or its value cannot be read as
            ' ScaleModeConstants. ToString then gives the member name for a defined value, such as
            ' "vbTwips", not its number.
            Dim value As VBRUN.ScaleModeConstants = GetContainerProperty("ScaleMode", VBRUN.ScaleModeConstants.vbTwips)
            Return value.ToString
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_ShowGrabHandles)> _
    <Obsolete("A propriedade ShowGrabHandles não é suportada e sempre retorna False.")> _
    Public ReadOnly Property ShowGrabHandles() As Boolean
        Get
            Return False
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_ShowHatching)> _
    <Obsolete("A propriedade ShowHatching não é suportada e sempre retorna False.")> _
    Public ReadOnly Property ShowHatching() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsMnemonics() As Boolean
        Get
            ' Fixed at True; the container is not consulted.
            Return True
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_TextAlign)> _
    <Obsolete("A propriedade TextAlign não é suportada e sempre retorna 0-General.")> _
    Public ReadOnly Property TextAlign() As Integer
        Get
            Return 0
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_UIDead)> _
    <Obsolete("A propriedade UIDead não é suportada e sempre retorna False.")> _
    Public ReadOnly Property UIDead() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property UserMode() As Boolean
        Get
            Return _userMode
        End Get
    End Property

#End Region

End Class
#End Region
