Imports System.Collections
Imports VBLibrary.VBRUN

''' <summary>
''' The VB6 event named Format is exposed as FormatEvent6 because the Format property already
''' uses that name in this class.
''' </summary>
<VB6Object("StdFormat.StdDataFormat", _
           TranslateEvents:="Format=FormatEvent6", _
           IgnoreMembers:="SubFormatType,LCID,HaveTrueFalseNull")> _
Public Class VB6StdDataFormat
    ''' <summary>
    ''' Raised only by property setters while no inner object is attached, and only when the new
    ''' value differs from the stored one.
    ''' </summary>
    Public Event Changed As VBLibrary.Events.VB6EventHandler
    Public Event FormatEvent6 As VB6StdDataFormatEventHandler
    Public Event UnFormat As VB6StdDataFormatEventHandler

    ' private state for this wrapper object
    Private _falseValue As Object = "False"             ' default value for FalseValue
    Private _firstDayOfWeek As StdFormat.FirstDayOfWeek = StdFormat.FirstDayOfWeek.fmtDayUseSystem
    Private _firstWeekOfYear As StdFormat.FirstWeekOfYear = StdFormat.FirstWeekOfYear.fmtWeekUseSystem
    Private _format As String = ""                      ' default value for Format
    Private _innerObject As Object                      ' the actual COM control
    Private _nullValue As Object = ""                   ' default value for NullValue
    Private _trueValue As Object = "True"               ' default value for TrueValue
    Private _type As StdFormat.FormatType

    Public Shared Function ConvertToFieldType(value As Object, fldType As Integer) As Object
        Return value
    End Function

    ' convert a value to its formatted representation and raise the FormatEvent6 event
    Public Function FormatValue(targetObject As Object, value As Object) As Object
        ' Nothing, DBNull and VB6Variant.Null all count as null. The fmtCustom branch ignores
        ' this flag and passes such values to Format6 as they are.
        Dim isNull As Boolean = (value Is Nothing OrElse value.Equals(DBNull.Value) OrElse value.Equals(VB6Variant.Null))

        ' save for later
        Dim format6Arg As VB6StdDataValue

        ' first, convert the value to its formatted representation
        Select Case Me.Type
            ' Types with no branch below, such as fmtGeneral, reach the event with the value
            ' unchanged.
            Case StdFormat.FormatType.fmtCustom
                ' format the value with the VB6-compatible Format6 function
                value = Format6(value, Me.Format, Me.FirstDayOfWeek, Me.FirstWeekOfYear)

            Case StdFormat.FormatType.fmtCheckbox
                ' there are three possible values, that map to the 3 possible checkbox states
                If isNull Then
                    value = CheckBoxConstants.vbGrayed
                ElseIf value.Equals(False) OrElse value.Equals(0) Then
                    value = CheckBoxConstants.vbUnchecked
                Else
                    value = CheckBoxConstants.vbChecked
                End If

            Case StdFormat.FormatType.fmtBoolean
                ' When the matching FalseValue, TrueValue or NullValue is Nothing, the value
                ' passes through unchanged.
                If Not isNull Then
                    ' test whether the value is false (i.e. it was unchecked)
                    If value.Equals(False) OrElse value.Equals(0) Then
                        ' convert to the falsevalue
                        If Me.FalseValue IsNot Nothing Then value = Me.FalseValue
                    Else
                        ' convert to the truevalue
                        If Me.TrueValue IsNot Nothing Then value = Me.TrueValue
                    End If
                Else
                    ' convert to the nullvalue
                    If Me.NullValue IsNot Nothing Then value = Me.NullValue
                End If

        End Select

        ' then build the VB6StdDataValue argument and raise the event
        format6Arg = New VB6StdDataValue(targetObject, value)
        ' Handlers may replace the Value of the argument. The caller gets whatever value is
        ' left after every handler has run.
        RaiseEvent FormatEvent6(format6Arg)
        Return format6Arg.Value
    End Function

    ' add support for implicit conversions
    Public Shared Widening Operator CType(obj As VB6StdDataFormat) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(var As VB6Variant) As VB6StdDataFormat
        Return VB6Variant.ConvertToType(Of VB6StdDataFormat)(var)
    End Operator

    ' convert a value from its formatted representation
    ' to its native data type (e.g., Integer > Boolean)
    Public Function UnformatValue(targetObject As Object, value As Object) As Object
        Dim unformatValueArg As VB6StdDataValue

        ' convert the value into its native type
        Select Case Me.Type
            ' value must not be Nothing here, because value.Equals would throw a
            ' NullReferenceException. Any value other than vbGrayed or vbUnchecked becomes
            ' True.
            Case StdFormat.FormatType.fmtCheckbox
                If value.Equals(CheckBoxConstants.vbGrayed) Then
                    value = DBNull.Value
                ElseIf value.Equals(CheckBoxConstants.vbUnchecked) Then
                    value = False
                Else
                    value = True
                End If

            ' NullValue is tested before FalseValue, so when both hold the same value it
            ' unformats to DBNull. Anything matching neither, including Nothing, becomes True.
            ' With the default values, "" gives DBNull, "False" gives False and "no" gives
            ' True.
            Case StdFormat.FormatType.fmtBoolean
                ' see whether the value should be converted to Null, False, or True
                If Me.NullValue IsNot Nothing AndAlso Me.NullValue.Equals(value) Then
                    value = DBNull.Value
                ElseIf Me.FalseValue IsNot Nothing AndAlso Me.FalseValue.Equals(value) Then
                    value = False
                Else
                    value = True
                End If

        End Select

        ' then build the VB6StdDataValue argument and raise the event
        unformatValueArg = New VB6StdDataValue(targetObject, value)
        RaiseEvent UnFormat(unformatValueArg)
        Return unformatValueArg.Value
    End Function


#Region "Automatic implementation of a property that delegates to innerObject"

    ' the value to be used as the FalseValue. Default is "False" (no relation to the System.Boolean value False)
    Public Property FalseValue() As Object
        Get
            ' With an inner object attached, the getter reads the value back and caches it in
            ' the field. If the object is later detached, the field keeps the last value seen.
            If _innerObject IsNot Nothing Then
                _falseValue = Functions.GetProperty(_innerObject, "FalseValue", Nothing)
            End If
            Return _falseValue
        End Get
        Set(ByVal value As Object)
            ' With an inner object attached, the value is only forwarded. The field is not
            ' updated until the next Get, and Changed is not raised.
            If _innerObject IsNot Nothing Then
                Functions.SetProperty(_innerObject, "FalseValue", value)
            Else
                If Not Object.Equals(_falseValue, value) Then
                    _falseValue = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    ' the first day of the week used when formatting dates
    Public Property FirstDayOfWeek() As StdFormat.FirstDayOfWeek
        Get
            If _innerObject IsNot Nothing Then
                ' CInt turns a Nothing result into 0.
                _firstDayOfWeek = CInt(Functions.GetProperty(_innerObject, "FirstDayOfWeek", Nothing))
            End If
            Return _firstDayOfWeek
        End Get
        Set(ByVal value As StdFormat.FirstDayOfWeek)
            If _innerObject IsNot Nothing Then
                Functions.SetProperty(_innerObject, "FirstDayOfWeek", value)
            Else
                If _firstDayOfWeek <> value Then
                    _firstDayOfWeek = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    ' the first week of the year used when formatting dates
    Public Property FirstWeekOfYear() As StdFormat.FirstWeekOfYear
        Get
            If _innerObject IsNot Nothing Then
                _firstWeekOfYear = CInt(Functions.GetProperty(_innerObject, "FirstWeekOfYear", Nothing))
            End If
            Return _firstWeekOfYear
        End Get
        Set(ByVal value As StdFormat.FirstWeekOfYear)
            If _innerObject IsNot Nothing Then
                Functions.SetProperty(_innerObject, "FirstWeekOfYear", value)
            Else
                If _firstWeekOfYear <> value Then
                    _firstWeekOfYear = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    ' A format string for the DataFormat object. This string is the same as the format string described in the Visual Basic Format function topic (with custom formats).
    Public Property Format() As String
        Get
            If _innerObject IsNot Nothing Then
                _format = CStr(Functions.GetProperty(_innerObject, "Format", Nothing))
            End If
            Return _format
        End Get
        Set(ByVal value As String)
            value = Functions.FixNullString(value)
            If _innerObject IsNot Nothing Then
                Functions.SetProperty(_innerObject, "Format", value)
            Else
                If _format <> value Then
                    _format = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    Public Property InnerComObject() As Object
        Get
            ' Created on first Get only. After creation every local field is copied into the
            ' new object, so values set earlier survive and later reads come from the object.
            If _innerObject Is Nothing Then
                Try
                    Dim asm As System.Reflection.Assembly
                    asm = System.Reflection.Assembly.Load("Microsoft.StdFormat, Version=7.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")
                    _innerObject = asm.CreateInstance("StdFormat.StdDataFormatClass")
                    If _innerObject Is Nothing Then
                        Return Nothing
                    End If
                Catch
                    ' A failed load or creation leaves _innerObject as Nothing. The properties
                    ' keep using the local fields, and the next Get tries again.
                    Return Nothing
                End Try

                ' restore previous values
                Functions.SetProperty(_innerObject, "Format", _format)
                Functions.SetProperty(_innerObject, "FalseValue", _falseValue)
                Functions.SetProperty(_innerObject, "TrueValue", _trueValue)
                Functions.SetProperty(_innerObject, "NullValue", _nullValue)
                Functions.SetProperty(_innerObject, "Type", _type)
                Functions.SetProperty(_innerObject, "FirstDayOfWeek", _firstDayOfWeek)
                Functions.SetProperty(_innerObject, "FirstWeekOfYear", _firstWeekOfYear)
            End If
            Return _innerObject
        End Get
        Set(ByVal value As Object)
            ' Assigning replaces the object without copying the local values into it.
            ' Assigning Nothing returns to the local fields as they were last read or set.
            _innerObject = value
        End Set
    End Property

    ' the value to be used as the NullValue. Default is "" (no relation to the System.String value Empty)
    Public Property NullValue() As Object
        Get
            If _innerObject IsNot Nothing Then
                _nullValue = Functions.GetProperty(_innerObject, "NullValue", Nothing)
            End If
            Return _nullValue
        End Get
        Set(ByVal value As Object)
            If _innerObject IsNot Nothing Then
                Functions.SetProperty(_innerObject, "NullValue", value)
            Else
                If Not Object.Equals(_nullValue, value) Then
                    _nullValue = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    ' the value to be used as the TrueValue. Default is "True" (no relation to the System.Boolean value True)
    Public Property TrueValue() As Object
        Get
            If _innerObject IsNot Nothing Then
                _trueValue = Functions.GetProperty(_innerObject, "TrueValue", Nothing)
            End If
            Return _trueValue
        End Get
        Set(ByVal value As Object)
            If _innerObject IsNot Nothing Then
                Functions.SetProperty(_innerObject, "TrueValue", value)
            Else
                If Not Object.Equals(_trueValue, value) Then
                    _trueValue = value
                    RaiseEvent Changed()
                End If
            End If
        End Set
    End Property

    ' The format type for the DataFormat object.
    Public Property Type() As StdFormat.FormatType
        Get
            If _innerObject IsNot Nothing Then
                _type = CInt(Functions.GetProperty(_innerObject, "Type", Nothing))
            End If
            Return _type
        End Get
        Set(ByVal value As StdFormat.FormatType)
            If _innerObject IsNot Nothing Then
                Functions.SetProperty(_innerObject, "Type", value)
            Else
                ' While detached, only the four listed types are accepted and any other value
                ' throws. With an inner object attached, the value is forwarded without this
                ' check.
                If _type <> value Then
                    Select Case value
                        Case StdFormat.FormatType.fmtGeneral, StdFormat.FormatType.fmtCustom, _
                             StdFormat.FormatType.fmtCheckbox, StdFormat.FormatType.fmtBoolean
                            ' these are the supported values
                            _type = value
                            RaiseEvent Changed()

                        Case Else
                            Throw New Exception("Unsupported value for the Type property")
                    End Select
                End If
            End If
        End Set
    End Property

#End Region

End Class

<VB6Object("StdFormat.StdDataFormats", DefaultMember:="Item")> _
Public Class VB6StdDataFormats
    Implements IEnumerable
    ''' <summary>
    ''' Callers use 1-based positions while the list is 0-based, hence the -1 in Add and Item.
    ''' </summary>
    Private ReadOnly _formats As New List(Of VB6StdDataFormat)()

    ' add a format to this collection
    Public Sub Add(dataFormat As VB6StdDataFormat, Optional index As Integer = -1)
        ' -1 appends. Any other index is 1-based, and the format goes before the item now at
        ' that position: with three items, Add(f, 2) makes f the second item and Add(f, 4)
        ' appends. 0, another negative or anything above Count+1 throws
        ' ArgumentOutOfRangeException.
        If index.Equals(-1) Then
            ' normal case: append at the end of the collection
            _formats.Add(dataFormat)
        Else
            ' insert at a specified location
            _formats.Insert(index - 1, dataFormat)
        End If
    End Sub

    ' implement the IEnumerable interface
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' delegate to the generic List(Of VB6StdDataFormat)
        Return _formats.GetEnumerator
    End Function

    ' add support for implicit conversions
    Public Shared Widening Operator CType(obj As VB6StdDataFormats) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(var As VB6Variant) As VB6StdDataFormats
        Return VB6Variant.ConvertToType(Of VB6StdDataFormats)(var)
    End Operator

    Public ReadOnly Property Count() As Integer
        Get
            Return _formats.Count
        End Get
    End Property

    ' the DefaultMember
    Default Public ReadOnly Property Item(index As Integer) As VB6StdDataFormat
        Get
            ' Item(1) is the first format. 0 or anything above Count throws
            ' ArgumentOutOfRangeException.
            Return _formats(index - 1)
        End Get
    End Property

End Class

''' <summary>
''' Passed to FormatEvent6 and UnFormat handlers, which change the result through Value. The
''' Friend constructor means only this library creates instances.
''' </summary>
<VB6Object("StdFormat.StdDataValue", DefaultMember:="Value")> _
Public Class VB6StdDataValue
    Private _TargetObject As Object     ' data bound control
    Private _Value As Object            ' value to be formatted or unformatted

    ' internal constructor
    Friend Sub New(targetObject As Object, value As Object)
        Me.TargetObject = targetObject
        Me.Value = value
    End Sub

    ' add support for implicit conversions
    Public Shared Widening Operator CType(obj As VB6StdDataValue) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(var As VB6Variant) As VB6StdDataValue
        Return VB6Variant.ConvertToType(Of VB6StdDataValue)(var)
    End Operator

    ' the bound object
    Public Property TargetObject() As Object
        Get
            Return _TargetObject
        End Get
        Set(ByVal value As Object)
            _TargetObject = value
        End Set
    End Property

    Public Property Value() As Object
        Get
            Return _Value
        End Get
        Set(ByVal value As Object)
            _Value = value
        End Set
    End Property

End Class
