Partial Public Class VB6Helpers

#Region " Obsolete and Checked Methods "

#Region " Pointers "

    ''' <summary>
    ''' Has no checks of its own; ptr is the same 32-bit Integer that ObjectPtr returns, so a value
    ''' from ObjectPtr can be handed straight back here.
    ''' </summary>
    Public Shared Function ObjectFromPtr(ByVal ptr As Integer, Optional ByVal throwIfNotFound As Boolean = True) As Object
      ' throwIfNotFound defaults to True; handling of a ptr that matches nothing is left to
      ' ObjectFromPtr6.
      Return VB6Support.ObjectFromPtr6(ptr, throwIfNotFound)
    End Function

    ''' <summary>
    ''' Pairs with ObjectFromPtr above; whether forceGC actually triggers a collection is decided
    ''' inside ObjectPtr6.
    ''' </summary>
    Public Shared Function ObjectPtr(ByVal obj As Object, Optional ByVal forceGC As Boolean = False) As Integer
      ' forceGC defaults to False; the result is a 32-bit Integer.
      Return VB6Support.ObjectPtr6(obj, forceGC)
    End Function

    ''' <summary>
    ''' The attribute carries only a message, so callers get a compiler warning rather than an error
    ''' and still build; the Portuguese text is what that warning shows.
    ''' </summary>
    <Obsolete("A função ObjPtr não é suportada. A função ObjPtr6 sempre dispara uma exceção.")>
    Public Shared Function ObjPtr(ByVal var As Object) As Integer
      ' Marked Obsolete so every call site gets a compiler warning; the work is done by
      ' ObjPtr_Core.
      Return VB6ObsoleteMethods.ObjPtr_Core(var)
    End Function

    ''' <summary>
    ''' Follows the same pattern as ObjPtr: a warning-level Obsolete marker and a one-line hand-off
    ''' to a Core method.
    ''' </summary>
    <Obsolete("A função StrPtr não é suportada. A função StrPtr6 sempre dispara uma exceção.")>
    Public Shared Function StrPtr(ByVal var As String) As Integer
      ' var is ByVal, so nothing StrPtr_Core does can reassign the caller's string variable.
      Return VB6ObsoleteMethods.StrPtr_Core(var)
    End Function

    ''' <summary>
    ''' Thirteen ByRef overloads for primitive types and one ByVal Object overload all send their
    ''' argument to VarPtr_Core; only the parameter type differs.
    ''' </summary>
    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As Byte) As Integer
      ' One ByRef overload per primitive type keeps the caller's variable, not a boxed copy, as
      ' the argument; the Object overload below is ByVal.
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As Char) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As Date) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As Decimal) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As Double) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As Short) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As Integer) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    ''' <summary>
    ''' Long is 64-bit, yet the result stays a 32-bit Integer, as it does for every other overload.
    ''' </summary>
    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As Long) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As SByte) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As Single) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As UShort) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    ''' <summary>
    ''' A UInteger above Integer.MaxValue reaches VarPtr_Core intact, because the parameter keeps
    ''' the caller's own UInteger type.
    ''' </summary>
    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As UInteger) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByRef var As ULong) As Integer
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

    ''' <summary>
    ''' Being ByVal, this overload takes a value type that has no overload of its own, such as
    ''' Boolean, as a boxed copy rather than as the caller's variable.
    ''' </summary>
    <Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")>
    Public Shared Function VarPtr(ByVal var As Object) As Integer
      ' Reference types and value types without their own overload bind here.
      Return VB6ObsoleteMethods.VarPtr_Core(var)
    End Function

#End Region

#Region " IMEStatus "

    ''' <summary>
    ''' Takes no arguments and calls nothing, so it is the only member in this group whose result is
    ''' fixed in the code itself.
    ''' </summary>
    <Obsolete("A função IMEStatus não é suportada. A função IMEStatus6 sempre retorna 0. No .NET, esta funcionalidade é substituída pela propriedade DefaultImeMode na maioria dos controles e pela enumeração ImeMode, ambas no namespace System.Windows.Forms.")>
    Public Shared Function IMEStatus() As Integer
      ' Always 0; the attribute text points to DefaultImeMode and ImeMode in Windows Forms
      ' instead.
      Return 0
    End Function

#End Region

#End Region

  End Class
