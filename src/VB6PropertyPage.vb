Imports VBLibrary.Events

''' <summary>
''' InheritedMembers is a regular expression whose negative lookahead refuses a match that begins
''' with any listed name before .+ takes the rest, so the list names the inherited members to leave
''' out.
''' </summary>
<ComponentModel.DefaultEvent("Click"), _
 ComponentModel.ToolboxItem(False), _
 VB6Object("VB.PropertyPage", IgnoreMembers:="Caption|ClientHeight|ClientLeft|ClientTop|ClientWidth|ScaleWidth|ScaleHeight", InheritedMembers:="(?!AccessKeys|Ambient|BackColor|BackStyle|ClipBehavior|ContainedControls|ContainerHwnd|DataMembers|Enabled|EventsFrozen|Extender|HitBehavior|HyperLink|MaskColor|MaskPicture|Parent|ParentControls|PropertyPages|AsyncRead|CancelAsyncRead|CanPropertyChange|DataMemberChanged|PropertyChanged|Size|AccessKeyPress|AmbientChanged|AsyncReadComplete|AsyncReadProgress|EnterFocus|ExitFocus|GetDataMember|Hide|HitTest|InitProperties|ReadProperties|Resize|Show|WriteProperties).+")> _
Public Class VB6PropertyPage
    Inherits VB6UserControl

    ''' <summary>
    ''' Occurs when the Apply button is clicked by the user.
    ''' </summary>
    Protected Shadows Event ApplyChanges As VB6EventHandler
    ''' <summary>
    ''' Occurs when anything is typed in a TextBox or ComboBox on a property page.
    ''' </summary>
    Protected Shadows Event EditProperty As VB6StringEventHandler
    ''' <summary>
    ''' Occurs when the PropertyPage's SelectedControls collection has changed.
    ''' </summary>
    Protected Shadows Event SelectionChanged As VB6EventHandler

    Public Shared Widening Operator CType(ByVal obj As VB6PropertyPage) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PropertyPage
        Return VB6Variant.ConvertToType(Of VB6PropertyPage)(var)
    End Operator

    ''' <summary>
    ''' Backing field for Changed, which shadows the base member and only stores and returns this
    ''' flag.
    ''' </summary>
    Private _Changed As Boolean
    ''' <summary>
    ''' Indicates whether the contents of the page have been modified.
    ''' </summary>
    ''' <remarks>When any control in the page changes, set this property to true to enable the Apply button. When the user clicks Apply, change the property to false to disable it.</remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Changed() As Boolean
        Get
            Return _Changed
        End Get
        Set(ByVal value As Boolean)
            _Changed = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string; the setter routes every value through VB6Support.FixNullString0
    ''' before storing it.
    ''' </summary>
    Private _caption As String = ""
    ''' <summary>
    ''' Specifies the caption of the PropertyPage.
    ''' </summary>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Caption() As String
        Get
            Return _caption
        End Get
        Set(ByVal value As String)
            _caption = VB6Support.FixNullString0(value)
        End Set
    End Property

    ''' <summary>
    ''' A collection of selected controls.
    ''' </summary>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property SelectedControls() As VB6SelectedControls
        Get
            ' Each read constructs a new VB6SelectedControls and the page keeps no reference to
            ' it, so two reads give two distinct objects.
            Return New VB6SelectedControls()
        End Get
    End Property
End Class

''' <summary>
''' Keeps four settings in plain fields; Execute, Replace and Test each build a fresh Regex from
''' Pattern, MultiLine and IgnoreCase on every call, so a change to any of them applies from the
''' next call, and only Execute and Replace look at Global.
''' </summary>
<VB6Object("VBScript_RegExp_55.RegExp")> _
Public Class VB6RegExp

    Private _Global As Boolean
    Private _IgnoreCase As Boolean
    Private _MultiLine As Boolean
    Private _Pattern As String = ""

    Public Function Execute(ByVal sourceString As String) As Object
        ' MultiLine and IgnoreCase map to the matching RegexOptions flags, combined with Or; an
        ' invalid Pattern makes this constructor throw ArgumentException, and a Pattern of Nothing
        ' ArgumentNullException.
        Dim rx As New Text.RegularExpressions.Regex(Pattern, If(MultiLine, Text.RegularExpressions.RegexOptions.Multiline, Text.RegularExpressions.RegexOptions.None) Or If(IgnoreCase, Text.RegularExpressions.RegexOptions.IgnoreCase, Text.RegularExpressions.RegexOptions.None))
        ' With Global set every match is collected, so the default empty Pattern on "ab" yields
        ' three empty matches at 0, 1 and 2; without it only the first match is taken.
        If [Global] Then
            Dim ml As New List(Of VB6Match)
            For Each m As Text.RegularExpressions.Match In rx.Matches(sourceString)
                ml.Add(GetVB6Match(m))
            Next
            Return New VB6MatchCollection(ml.ToArray)
        Else
            Dim m As Text.RegularExpressions.Match = rx.Match(sourceString)
            If m.Success Then
                Return New VB6MatchCollection(New VB6Match() {GetVB6Match(m)})
            Else
                ' A failed match still gives a collection, just an empty one, so Execute returns a
                ' VB6MatchCollection in every branch.
                Return New VB6MatchCollection(New VB6Match() {})
            End If
        End If
    End Function

    Private Function GetVB6Match(ByVal m As Text.RegularExpressions.Match) As VB6Match
        Dim submatches As New List(Of String)
        ' Group 0 is the whole match and becomes the match value, not a submatch; groups 1 onward
        ' are copied in order, and a group that took no part gives an empty string, so "(a)(b)?"
        ' on "a" yields submatches "a" and "".
        If m.Groups.Count > 1 Then
            For i As Integer = 1 To m.Groups.Count - 1
                submatches.Add(m.Groups(i).Value)
            Next
        End If
        ' Index is the zero-based position reported by the .NET match.
        Return New VB6Match(m.Index, m.Length, New VB6SubMatches(submatches.ToArray), m.Value)
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6RegExp) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6RegExp
        Return VB6Variant.ConvertToType(Of VB6RegExp)(var)
    End Operator

    ''' <summary>
    ''' replaceVar is read as a .NET replacement string, so $1 inserts group 1; without Global the
    ''' count argument of 1 replaces only the first match.
    ''' </summary>
    Public Function Replace(ByVal sourceString As String, ByVal replaceVar As String) As String
        Dim rx As New Text.RegularExpressions.Regex(Pattern, If(MultiLine, Text.RegularExpressions.RegexOptions.Multiline, Text.RegularExpressions.RegexOptions.None) Or If(IgnoreCase, Text.RegularExpressions.RegexOptions.IgnoreCase, Text.RegularExpressions.RegexOptions.None))
        If [Global] Then
            Return rx.Replace(sourceString, replaceVar)
        Else
            Return rx.Replace(sourceString, replaceVar, 1)
        End If
    End Function

    ''' <summary>
    ''' Test ignores Global, since one match anywhere is enough for IsMatch.
    ''' </summary>
    Public Function Test(ByVal sourceString As String) As Boolean
        Dim rx As New Text.RegularExpressions.Regex(Pattern, If(MultiLine, Text.RegularExpressions.RegexOptions.Multiline, Text.RegularExpressions.RegexOptions.None) Or If(IgnoreCase, Text.RegularExpressions.RegexOptions.IgnoreCase, Text.RegularExpressions.RegexOptions.None))
        Return rx.IsMatch(sourceString)
    End Function

    Public Property [Global] As Boolean
        Get
            Return _Global
        End Get
        Set(ByVal value As Boolean)
            _Global = value
        End Set
    End Property

    Public Property IgnoreCase As Boolean
        Get
            Return _IgnoreCase
        End Get
        Set(ByVal value As Boolean)
            _IgnoreCase = value
        End Set
    End Property

    Public Property MultiLine As Boolean
        Get
            Return _MultiLine
        End Get
        Set(ByVal value As Boolean)
            _MultiLine = value
        End Set
    End Property

    Public Property Pattern As String
        Get
            Return _Pattern
        End Get
        Set(ByVal value As String)
            _Pattern = value
        End Set
    End Property

End Class
