Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Reflection

<VB6Object("VB.Forms", DefaultMember:="Item")> Public Class VB6Forms
    Implements System.Collections.IEnumerable

    Private _IncludeNetForms As Boolean
    ''' <summary>
    ''' Shared by every VB6Forms instance; each instance only filters this one list by its
    ''' client assembly.
    ''' </summary>
    Private Shared ReadOnly s_loadedForms As New List(Of Form)
    Private ReadOnly _clientAssembly As Assembly

    Friend Sub New()

        ' With no client assembly, every loaded form is listed regardless of its assembly.
        Me.New(Nothing)

    End Sub

    Public Sub New(ByVal clientAssembly As Assembly)

        _clientAssembly = clientAssembly

    End Sub

    Public Function Add(ByVal name As String) As VB6Form

        'Reflection.Assembly.GetCallingAssembly is neccessary to get the calling Assembly. Referencing the current 
        'Assembly instance will not work because the alias declared in the MSCompatProject will be invoking this method 
        'and it is a different assembly

        Dim callingAssembly As Assembly = Reflection.Assembly.GetCallingAssembly()

        'the "Add" method with one paramter accepts the fully qualified type name for the 
        'form to be instantiated. This can be implmented by meerly prepending the assembly name on the form name
        name = callingAssembly.GetName.Name & "." & name

        ' CreateInstance ignores case here and yields Nothing when no such type exists; the
        ' TryCast also yields Nothing for a non-VB6Form type, so Add returns Nothing in both
        ' cases. The name is prefixed with the calling assembly's name, so "Form1" called from
        ' assembly "MyApp" looks up "MyApp.Form1".
        Dim da As VB6Form = TryCast(callingAssembly.CreateInstance(name, True), VB6Form)

        'we need to call PerformLoad, since we cannot easily add it as a call in the constructor, unlike vb6 which does this automatically.
        If da IsNot Nothing Then
            da.PerformLoad()
        End If

        Return da

    End Function

    Friend Shared Sub AddLoadedForm(ByVal form As VB6Form)

        If Not s_loadedForms.Contains(form) Then
            s_loadedForms.Add(form)
        End If

    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        Return GetMergedCollections.GetEnumerator

    End Function

    Private Function GetMergedCollections() As List(Of Form)

        Dim forms As New List(Of Form)

        If _clientAssembly IsNot Nothing Then

            For Each objForm As Form In s_loadedForms

                ' Keeps only forms whose type is defined in the client assembly, so each
                ' assembly sees just its own forms.
                If objForm.GetType.Assembly Is _clientAssembly Then

                    forms.Add(objForm)

                End If

            Next

        Else

            forms.AddRange(s_loadedForms)

        End If

        If Me.IncludeNetForms Then

            For Each objForm As Form In Application.OpenForms

                ' Application.OpenForms can hold forms already taken from the loaded list, so
                ' duplicates are skipped, and the hidden startup form is never listed.
                If (Not forms.Contains(objForm)) AndAlso _
                   Not TypeOf objForm Is VB6HiddenStartupForm Then

                    forms.Add(objForm)

                End If

            Next

        End If

        Return forms

    End Function

    Friend Function HasOpenForms(Optional ByVal dontCountThisform As Form = Nothing) As Boolean

        ' Loaded forms count as open even if not shown; only the excluded form is ignored.
        For Each objForm As Form In s_loadedForms

            If objForm IsNot dontCountThisform Then
                Return True
            End If

        Next

        For Each objForm As Form In Application.OpenForms

            If objForm IsNot dontCountThisform Then

                If Not TypeOf objForm Is VB6HiddenStartupForm Then
                    Return True
                End If

            End If

        Next

        Return False

    End Function

    'Allows for an implicit conversion from VB6 Variant to VB6Forms
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Forms

        Return VB6Variant.ConvertToType(Of VB6Forms)(var)

    End Operator

    'Allows for an implicit conversion from VB6 object to VB6 Variant
    Public Shared Widening Operator CType(ByVal obj As VB6Forms) As VB6Variant

        Return VB6Variant.ConvertFromType(Of VB6Forms)(obj)

    End Operator

    Friend Shared Sub RemoveLoadedForm(ByVal form As VB6Form)

        If s_loadedForms.Contains(form) Then
            s_loadedForms.Remove(form)
        End If

    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            ' The merged list is rebuilt on every call, so Count and Item reflect the current
            ' state each time.
            Return Me.GetMergedCollections.Count
        End Get
    End Property

    Public Property IncludeNetForms() As Boolean
        Get
            Return _IncludeNetForms
        End Get
        Set(ByVal Value As Boolean)
            _IncludeNetForms = Value
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Object
        Get
            ' Zero-based; an index outside the merged list throws.
            Return Me.GetMergedCollections.Item(index)
        End Get
    End Property
End Class
