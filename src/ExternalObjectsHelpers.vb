Imports System.Reflection
Imports System.Windows.Forms

Module ExternalObjectsHelpers

    Public ReadOnly LibraryAssembly As Assembly
    Public ReadOnly LibraryNamespace As String
    Public DefaultControlType, DefaultDataEnvironmentType, DefaultFormType, DefaultMdiFormType As Type
    Public DefaultPropertyPageType, DefaultUserControlType, DefaultUserDocumentType As Type

    ''' <summary>
    ''' The module constructor runs on first use of any module member. Both fields are set before
    ''' InitializeLibrary, so that call can read them.
    ''' </summary>
    Sub New()
        LibraryAssembly = GetType(VB6Utils).Assembly
        LibraryNamespace = GetType(VB6Utils).Namespace
        ' finish initialization of this library
        VB6SpecialMethods.InitializeLibrary()
    End Sub

    ' special code for PowerPacks shapes
    Public Function GetControlParentProperty(ByVal control As Object) As Object
        ' Real controls go to the typed overload. The reflection path below handles only
        ' non-Control objects.
        Dim ctrl As Control = TryCast(control, Control)
        If ctrl IsNot Nothing Then
            Return GetControlParentProperty(ctrl)
        End If
        ' the issue is that the parent type may be Control and therefore it lacks VB6-style public fields
        Dim currentType As Type = control.GetType().BaseType
        ' Precondition: the object must derive from a type in a PowerPacks namespace. Otherwise
        ' the walk reaches a null base type and throws outside the Try.
        While currentType.Namespace <> "Microsoft.VisualBasic.PowerPacks" AndAlso _
            currentType.Namespace <> "Microsoft.VisualBasic.PowerPacks2"
            currentType = currentType.BaseType()
        End While

        ' fail if PowerPacks2 are not installed
        Try
            ' return the current parent property
            Dim propInfo As PropertyInfo = currentType.GetProperty("Parent")
            If propInfo Is Nothing Then
                Return Nothing
            Else
                Return propInfo.GetValue(control, Nothing)
            End If

        Catch
            Return Nothing

        End Try
    End Function

    ' special code for objects implementing a Parent property (subclasses of Control)
    Public Function GetControlParentProperty(ByVal ctrl As Control) As Object
        Dim realParent As Object = ctrl.Parent
        ' A control on a tab page of a migrated tab control reports the owning tab control.
        Dim page As TabPage = TryCast(realParent, TabPage)
        If page IsNot Nothing Then
            Dim owner As Object = GetControlParentProperty(page)
            If TypeOf owner Is VB6SSTab Then realParent = owner
        End If
        ' A TabPage with no parent is redirected only when Parent is Nothing, so an attached page
        ' keeps its real parent.
        If realParent Is Nothing AndAlso TypeOf ctrl Is TabPage Then
            ' tab pages are handled specially.
            ' We redirect to their owner TabControl object
            realParent = VB6SSTab.GetTabPageParent(CType(ctrl, TabPage))
        End If

        Return realParent
    End Function

    Sub SetDefaultObjectTypes()
        ' Each lookup may return Nothing, and the fields then stay Nothing.
        DefaultFormType = Functions.ConvertTypeNameToNetType("VB.Form", Nothing, False)
        DefaultMdiFormType = Functions.ConvertTypeNameToNetType("VB.MDIForm", Nothing, False)
        DefaultUserControlType = Functions.ConvertTypeNameToNetType("VB.UserControl", Nothing, False)
        DefaultPropertyPageType = Functions.ConvertTypeNameToNetType("VB.PropertyPage", Nothing, False)
        DefaultUserDocumentType = Functions.ConvertTypeNameToNetType("VB.UserDocument", Nothing, False)
        DefaultDataEnvironmentType = Functions.ConvertTypeNameToNetType("DERuntimeObjects.DataEnvironment", Nothing, False)

        ' get the control type by reading the base types of the Form class
        If DefaultFormType IsNot Nothing Then
            ' Assumes the form type has at least four ancestors, otherwise BaseType() on Nothing
            ' throws.
            DefaultControlType = DefaultFormType.BaseType().BaseType().BaseType().BaseType()
        End If
    End Sub


End Module
