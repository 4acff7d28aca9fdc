Partial Public Class VB6Helpers

#Region " Contants and static fields"

  ''' <summary>
  ''' String used in logical optional parameters.
  ''' </summary>
  Public Const MissingValue As String = "(Missing Value)" & vbVerticalTab & vbFormFeed

  ''' <summary>
  ''' Object error number of basic runtime errors.
  ''' </summary>
  Public Const ObjectError As Integer = &H80040000
  ''' <summary>
  ''' Fixed en-US culture, so DateConst reads month/day/year text the same way whatever the
  ''' thread's culture is.
  ''' </summary>
  Private Shared s_cultureEnUs As System.Globalization.CultureInfo = System.Globalization.CultureInfo.GetCultureInfo("en-US")

#End Region

#Region " VB6 Functions "

  ''' <summary>
  ''' Gets an empty Date value.
  ''' </summary>
  Public Const EmptyDate As Date = #12/30/1899#

#End Region

#Region " VB6 State - manipulate static fields "

  ''' <summary>
  ''' Gets/sets the error object last error description.
  ''' </summary>
  <ThreadStatic()>
  Public Shared LastErrorDescription As String

  ''' <summary>
  ''' Gets/sets the error object last error code.
  ''' </summary>
  <ThreadStatic()>
  Public Shared LastErrorNumber As Integer

  ''' <summary>
  ''' Gets/sets the last exception thrown during SetErrorResumeNext or SetError execution.
  ''' </summary>
  <ThreadStatic()>
  Public Shared LastException As Exception

  ''' <summary>
  ''' Reads and writes go straight through to VB6Support.DefaultNullValue6; nothing is cached
  ''' here.
  ''' </summary>
  Public Shared Property DefaultNullValue() As Object
    Get
      Return VB6Support.DefaultNullValue6
    End Get
    Set(ByVal value As Object)
      VB6Support.DefaultNullValue6 = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the list object itself, so whatever callers add stays referenced for as long as it
  ''' remains in the list.
  ''' </summary>
  Public Shared ReadOnly Property KeepAliveObjects() As List(Of Object)
    Get
      Return VB6SpecialMethods.KeepAliveObjects6
    End Get
  End Property

  Public Shared ReadOnly Property DBEngine() As DAODBEngine
    Get
      Return VB6Methods.DBEngine6
    End Get
  End Property

  <Obsolete("A propriedade Calendar não é suportada. A propriedade Calendar6 sempre retorna 0 (vbCalGreg). Atribuir um valor diferente de zero dispara uma exceção.")>
  Public Shared Property Calendar() As Integer
    Get
      ' Only 0 (Gregorian) is ever reported.
      Return 0
    End Get
    Set(ByVal value As Integer)
      ' Assigning 0 is accepted silently; any other value is reported through
      ' VB6Errors.UnsupportedMember.
      If value <> 0 Then
        VB6Errors.UnsupportedMember("A propriedade Calendar não é suportada. A propriedade Calendar6 sempre retorna 0 (vbCalGreg). Atribuir um valor diferente de zero dispara uma exceção.")
      End If
    End Set
  End Property

#End Region

#Region " VB6 Functions Properties"

  ''' <summary>
  ''' Upper limit of the Windows Forms DateTimePicker (DateTimePicker.MaximumDateTime).
  ''' </summary>
  Public Const VB6DTPicker_MaxDate As Date = #12/31/9998#

  ''' <summary>
  ''' Lower limit of the Windows Forms DateTimePicker (DateTimePicker.MinimumDateTime).
  ''' </summary>
  Public Const VB6DTPicker_MinDate As Date = #1/1/1753#

#End Region

#Region " On Error "

  <ThreadStatic()>
  Private Shared t_onErrorResumeNext As Boolean?

  ''' <summary>
  ''' Defines the error level. This is "On Error Resume Next", "On Error Goto", "On Error Go To -1". "On Error Goto label" is not supported,
  ''' since it requires a generalized GOTO statement.
  ''' </summary>
  Public Shared Property OnErrorResumeNext() As Boolean
    Get
      Return t_onErrorResumeNext.GetValueOrDefault(True)
    End Get
    Set(ByVal value As Boolean)
      t_onErrorResumeNext = value
    End Set
  End Property

#End Region

End Class
