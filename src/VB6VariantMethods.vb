' Emulates VB6 Variant rules for Empty, Null, Missing and object tests on top of
' Microsoft.VisualBasic runtime functions, and is compiled only when VB6_MODE is True. Sentinel
' strings mark an Empty, Null or Missing optional argument, and FixOptionalParameter6 turns them
' into the shared Empty6, Null6 and Missing6 fields, which SetNullEmptyMissingValues can replace.
' IsNull6, IsEmpty6, IsMissing6 and IsObject6 read those same fields. The wrapper functions pass
' their arguments through CheckIsNull, which unwraps a VB6Variant and either returns
' VB6Config.ReturnedNullValue or hands Null to VB6Errors.InvalidUseOfNull.
' AssignVariantParameters6 copies VB6Variant results back into ByRef arguments.
#If (VB6_MODE = True) Then
Imports System
Imports System.Diagnostics.CodeAnalysis
Imports System.Data

''' -----------------------------------------------------------------------------
''' <summary>
''' Provides methods for processing some operations on VB6Variant/object types
''' </summary>
''' -----------------------------------------------------------------------------
Public Module VB6VariantMethods

#Region " Constants "

    ''' <summary>
    ''' The appended vertical tab and form feed make these three markers unlikely to equal ordinary
    ''' text. They are matched with String.Equals, which is exact and case-sensitive.
    ''' SetNullEmptyMissingValues repeats the same literals as its parameter defaults, so a change
    ''' here must be made there too, or omitted arguments will stop being recognised as "leave
    ''' unchanged".
    ''' </summary>
    Public Const MissingValue6 As String = "(Missing Value)" & vbVerticalTab & vbFormFeed
    ''' <summary>
    ''' FixOptionalParameter6 turns this marker into Empty6, and IsEmpty6 counts a value equal to it
    ''' as Empty without any conversion.
    ''' </summary>
    Public Const MissingEmpty6 As String = "(Empty Value)" & vbVerticalTab & vbFormFeed
    ''' <summary>
    ''' IsNull6 and IsObject6 compare against this marker directly, and FixOptionalParameter6 turns
    ''' it into Null6.
    ''' </summary>
    Public Const MissingNull6 As String = "(Null Value)" & vbVerticalTab & vbFormFeed

#End Region

#Region " Internal Values "

    ''' <summary>
    ''' This is a shared, mutable, module-level field, read at call time by IsMissing6 and
    ''' FixOptionalParameter6. In this module only SetNullEmptyMissingValues reassigns it, but it is
    ''' Public, so other code can also change it, and that affects every later call.
    ''' </summary>
    Public Missing6 As Reflection.Missing = System.Reflection.Missing.Value
    ''' <summary>
    ''' Empty6 is Nothing by default, so IsEmpty6(Object) accepts Nothing through both its
    ''' Object.Equals test and its explicit Nothing test, and CVar6(Empty6) wraps Nothing.
    ''' </summary>
    Public Empty6 As Object = Nothing
    ''' <summary>
    ''' IsNull6 and IsObject6 compare against this field with Object.Equals. If
    ''' SetNullEmptyMissingValues replaces it, the new value is what counts as Null from then on.
    ''' </summary>
    Public Null6 As DBNull = DBNull.Value

#End Region

#Region " AssignVariantParameters6 "

    ''' <summary>
    ''' Writes a VB6Variant result back into a caller's ByRef argument, choosing between the raw
    ''' value and the wrapper. If both sides are arrays, the raw array is copied. If par1 already
    ''' holds a reference type such as a String, it receives var1.Value. If par1 holds a boxed value
    ''' type, it receives the VB6Variant itself. For example, par1 = "abc" with var1 holding 5
    ''' leaves par1 = 5, while par1 = 3 with the same var1 leaves par1 pointing at var1.
    ''' </summary>
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant)
        ' Both tests must hold. An array par1 given a non-array var1 falls through to the branches
        ' below.
        If IsArray(par1) AndAlso var1.IsArray Then
            par1 = var1.Value
        ElseIf par1 IsNot Nothing OrElse var1.Value IsNot Nothing Then
            ' IsReference checks the current contents of par1, not the declared type, so the same
            ' call site can get different results depending on what the argument held before the
            ' call.
            If IsReference(par1) Then
                par1 = var1.Value
            Else
                par1 = var1
            End If
        End If
    End Sub
    ''' <summary>
    ''' These overloads, from two to twenty pairs, apply the single-pair rule to each (parN, varN)
    ''' in order from left to right. The pairs are independent, but if the same variable is passed
    ''' ByRef in two slots, the later pair's assignment is the one that remains.
    ''' </summary>
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant, ByRef par16 As Object, ByVal var16 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant, ByRef par16 As Object, ByVal var16 As VB6Variant, ByRef par17 As Object, ByVal var17 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
        AssignVariantParameters6(par17, var17)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant, ByRef par16 As Object, ByVal var16 As VB6Variant, ByRef par17 As Object, ByVal var17 As VB6Variant, ByRef par18 As Object, ByVal var18 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
        AssignVariantParameters6(par17, var17)
        AssignVariantParameters6(par18, var18)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant, ByRef par16 As Object, ByVal var16 As VB6Variant, ByRef par17 As Object, ByVal var17 As VB6Variant, ByRef par18 As Object, ByVal var18 As VB6Variant, ByRef par19 As Object, ByVal var19 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
        AssignVariantParameters6(par17, var17)
        AssignVariantParameters6(par18, var18)
        AssignVariantParameters6(par19, var19)
    End Sub
    Public Sub AssignVariantParameters6(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant, ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant, ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant, ByRef par16 As Object, ByVal var16 As VB6Variant, ByRef par17 As Object, ByVal var17 As VB6Variant, ByRef par18 As Object, ByVal var18 As VB6Variant, ByRef par19 As Object, ByVal var19 As VB6Variant, ByRef par20 As Object, ByVal var20 As VB6Variant)
        AssignVariantParameters6(par1, var1)
        AssignVariantParameters6(par2, var2)
        AssignVariantParameters6(par3, var3)
        AssignVariantParameters6(par4, var4)
        AssignVariantParameters6(par5, var5)
        AssignVariantParameters6(par6, var6)
        AssignVariantParameters6(par7, var7)
        AssignVariantParameters6(par8, var8)
        AssignVariantParameters6(par9, var9)
        AssignVariantParameters6(par10, var10)
        AssignVariantParameters6(par11, var11)
        AssignVariantParameters6(par12, var12)
        AssignVariantParameters6(par13, var13)
        AssignVariantParameters6(par14, var14)
        AssignVariantParameters6(par15, var15)
        AssignVariantParameters6(par16, var16)
        AssignVariantParameters6(par17, var17)
        AssignVariantParameters6(par18, var18)
        AssignVariantParameters6(par19, var19)
        AssignVariantParameters6(par20, var20)
    End Sub

#End Region

#Region " CallByName6 "

    ''' <summary>
    ''' Late-bound call that first unwraps a VB6Variant target, so CallByName looks up ProcName on
    ''' the wrapped object and not on the wrapper.
    ''' </summary>
    Public Function CallByName6(ByVal obj As Object, ByVal ProcName As String, ByVal CallType As CallType, ByVal Args() As Object) As Object
        ' CheckIsNull takes obj ByRef. Afterwards obj holds either the unwrapped value or
        ' VB6Config.ReturnedNullValue, and that is what CallByName receives if InvalidUseOfNull
        ' returns.
        If (CheckIsNull(obj)) Then
            VB6Errors.InvalidUseOfNull()
        End If
        ' CallType selects method, property get, property let or property set, and Args are passed
        ' through unchanged.
        Return CallByName(obj, ProcName, CallType, Args)
    End Function

#End Region

#Region " FixOptionalParameter6 "

    ''' <summary>
    ''' Converts a sentinel marker back into the current Empty6, Null6 or Missing6 value. A marker
    ''' inside a VB6Variant is replaced by a new wrapper built with CVar6, so the caller keeps a
    ''' VB6Variant. A bare marker is replaced by the raw field value. The three markers differ, so
    ''' the order of the tests does not change the result.
    ''' </summary>
    Public Sub FixOptionalParameter6(ByRef value As Object)
        Dim var As VB6Variant
        If TypeOf value Is VB6Variant Then
            var = DirectCast(value, VB6Variant)
            ' This tests the wrapper's Value, not the wrapper itself, so a VB6Variant holding the
            ' empty marker becomes CVar6(Empty6), a wrapper around the current Empty6.
            If MissingEmpty6.Equals(var.Value) Then
                value = CVar6(Empty6)
            ElseIf MissingNull6.Equals(var.Value) Then
                value = CVar6(Null6)
            ElseIf MissingValue6.Equals(var.Value) Then
                value = CVar6(Missing6)
            Else
                ' A VB6Variant holding anything other than a marker fails this assertion in debug
                ' builds and is left as it was. Callers should only pass values known to hold a
                ' marker.
                Debug.Assert(False, "FixOptionalParameter6(VB6Variant) unknown method")
            End If
        Else
            ' For a non-wrapper value, the raw field is stored directly. For example, the null
            ' marker becomes Null6, which is DBNull.Value unless it has been replaced.
            If MissingEmpty6.Equals(value) Then
                value = Empty6
            ElseIf MissingNull6.Equals(value) Then
                value = Null6
            ElseIf MissingValue6.Equals(value) Then
                value = Missing6
            Else
                ' Any other plain value, including Nothing, fails the assertion in debug builds
                ' and is left unchanged.
                Debug.Assert(False, "FixOptionalParameter6(object) unknown method")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The overloads with two to nine values fix each ByRef argument in turn through the
    ''' single-value overload.
    ''' </summary>
    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
        FixOptionalParameter6(value7)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object, ByRef value8 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
        FixOptionalParameter6(value7)
        FixOptionalParameter6(value8)
    End Sub

    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object, ByRef value8 As Object, ByRef value9 As Object)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
        FixOptionalParameter6(value7)
        FixOptionalParameter6(value8)
        FixOptionalParameter6(value9)
    End Sub

    ''' <summary>
    ''' No overload takes exactly 10 to 49 values, so any call with ten to fifty arguments resolves
    ''' here. Each of the fifty slots, supplied or defaulted, goes through the single-value overload
    ''' in order.
    ''' </summary>
    Public Sub FixOptionalParameter6(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object, ByRef value8 As Object, ByRef value9 As Object, ByRef value10 As Object, Optional ByRef value11 As Object = Nothing, Optional ByRef value12 As Object = Nothing, Optional ByRef value13 As Object = Nothing, Optional ByRef value14 As Object = Nothing, Optional ByRef value15 As Object = Nothing, Optional ByRef value16 As Object = Nothing, Optional ByRef value17 As Object = Nothing, Optional ByRef value18 As Object = Nothing, Optional ByRef value19 As Object = Nothing, Optional ByRef value20 As Object = Nothing, Optional ByRef value21 As Object = Nothing, Optional ByRef value22 As Object = Nothing, Optional ByRef value23 As Object = Nothing, Optional ByRef value24 As Object = Nothing, Optional ByRef value25 As Object = Nothing, Optional ByRef value26 As Object = Nothing, Optional ByRef value27 As Object = Nothing, Optional ByRef value28 As Object = Nothing, Optional ByRef value29 As Object = Nothing, Optional ByRef value30 As Object = Nothing, Optional ByRef value31 As Object = Nothing, Optional ByRef value32 As Object = Nothing, Optional ByRef value33 As Object = Nothing, Optional ByRef value34 As Object = Nothing, Optional ByRef value35 As Object = Nothing, Optional ByRef value36 As Object = Nothing, Optional ByRef value37 As Object = Nothing, Optional ByRef value38 As Object = Nothing, Optional ByRef value39 As Object = Nothing, Optional ByRef value40 As Object = Nothing, Optional ByRef value41 As Object = Nothing, Optional ByRef value42 As Object = Nothing, Optional ByRef value43 As Object = Nothing, Optional ByRef value44 As Object = Nothing, Optional ByRef value45 As Object = Nothing, Optional ByRef value46 As Object = Nothing, Optional ByRef value47 As Object = Nothing, Optional ByRef value48 As Object = Nothing, Optional ByRef value49 As Object = Nothing, Optional ByRef value50 As Object = Nothing)
        FixOptionalParameter6(value)
        FixOptionalParameter6(value2)
        FixOptionalParameter6(value3)
        FixOptionalParameter6(value4)
        FixOptionalParameter6(value5)
        FixOptionalParameter6(value6)
        FixOptionalParameter6(value7)
        FixOptionalParameter6(value8)
        FixOptionalParameter6(value9)
        FixOptionalParameter6(value10)
        FixOptionalParameter6(value11)
        FixOptionalParameter6(value12)
        FixOptionalParameter6(value13)
        FixOptionalParameter6(value14)
        FixOptionalParameter6(value15)
        FixOptionalParameter6(value16)
        FixOptionalParameter6(value17)
        FixOptionalParameter6(value18)
        FixOptionalParameter6(value19)
        FixOptionalParameter6(value20)
        FixOptionalParameter6(value21)
        FixOptionalParameter6(value22)
        FixOptionalParameter6(value23)
        FixOptionalParameter6(value24)
        FixOptionalParameter6(value25)
        FixOptionalParameter6(value26)
        FixOptionalParameter6(value27)
        FixOptionalParameter6(value28)
        FixOptionalParameter6(value29)
        FixOptionalParameter6(value30)
        FixOptionalParameter6(value31)
        FixOptionalParameter6(value32)
        FixOptionalParameter6(value33)
        FixOptionalParameter6(value34)
        FixOptionalParameter6(value35)
        FixOptionalParameter6(value36)
        FixOptionalParameter6(value37)
        FixOptionalParameter6(value38)
        FixOptionalParameter6(value39)
        FixOptionalParameter6(value40)
        FixOptionalParameter6(value41)
        FixOptionalParameter6(value42)
        FixOptionalParameter6(value43)
        FixOptionalParameter6(value44)
        FixOptionalParameter6(value45)
        FixOptionalParameter6(value46)
        FixOptionalParameter6(value47)
        FixOptionalParameter6(value48)
        FixOptionalParameter6(value49)
        FixOptionalParameter6(value50)
    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' This is the shared gate for the wrapper functions. It returns True for Null and then
    ''' overwrites obj with VB6Config.ReturnedNullValue. Otherwise it returns False, and a
    ''' VB6Variant argument has been replaced by its Value. Callers receive their own parameter
    ''' ByVal and pass it here ByRef, so "Return obj" after a True result returns ReturnedNullValue
    ''' to the caller.
    ''' </summary>
    Private Function CheckIsNull(ByRef obj As Object) As Boolean
        ' IsNull6 also follows an object's default member, so an object whose default member is
        ' Null is treated here as Null.
        If (IsNull6(obj)) Then
            obj = VB6Config.ReturnedNullValue
            Return True
        ElseIf obj IsNot Nothing AndAlso TypeOf obj Is VB6Variant Then
            ' Only one level is removed. A VB6Variant whose Value is another VB6Variant stays
            ' wrapped once.
            obj = DirectCast(obj, VB6Variant).Value
        End If
        Return False
    End Function

    ''' <summary>
    ''' Null propagates as ReturnedNullValue. Otherwise the unwrapped value is passed to Chr as a
    ''' character code and the character is returned as a String, so 65 gives "A".
    ''' </summary>
    Public Function Chr6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Chr(obj).ToString()
    End Function

    ''' <summary>
    ''' Null propagates. A non-empty value is reduced to its first character and used as a drive
    ''' letter. A missing argument, an empty string, or a variant that unwraps to Nothing gives the
    ''' current directory.
    ''' </summary>
    Public Function CurDir6(Optional ByVal obj As Object = "") As Object
        If CheckIsNull(obj) Then Return obj
        If obj IsNot Nothing AndAlso obj.ToString.Length <> 0 Then
            ' Only the first character is used, so "D:\Work" asks CurDir for the current directory
            ' of drive D, and the rest of the text is ignored.
            Return CurDir(CStr(obj)(0))
        End If
        Return CurDir()
    End Function

    ''' <summary>
    ''' An existing VB6Variant is returned as the same instance rather than copied, so changes made
    ''' through the result are visible through the argument. Anything else, including Nothing, gets
    ''' a new wrapper.
    ''' </summary>
    Public Function CVar6(ByVal value As Object) As VB6Variant
        If TypeOf value Is VB6Variant Then
            Return DirectCast(value, VB6Variant)
        End If
        Return New VB6Variant(value)
    End Function

    ' The cvar value should be CVar6(myArray(...)) for non VB6Variant arrays
    Public Function CVarArray6(ByVal value As Object) As Object
        ' Nothing, a VB6Variant wrapping Nothing, or a fixed string or other wrapper whose
        ' unwrapped value is Nothing gives Nothing, without raising a type mismatch.
        If value Is Nothing OrElse GetVB6VariantValue(value) Is Nothing Then Return Nothing
        ' A VB6Variant is unwrapped only when it reports an array. A scalar VB6Variant stays
        ' wrapped and matches none of the array shapes below.
        If TypeOf value Is VB6Variant AndAlso DirectCast(value, VB6Variant).IsArray Then
            value = DirectCast(value, VB6Variant).Value
        End If
        ' VB6Variant arrays of rank 1 to 3 are returned as the same instance, not copied.
        If TypeOf value Is VB6Variant() OrElse TypeOf value Is VB6Variant(,) OrElse TypeOf value Is VB6Variant(,,) Then
            Return CType(value, Object)
        End If
        ' A .NET array of rank 1 to 3 is copied into a new VB6Variant array with the same upper
        ' bounds, and each element is converted with CVar6. For example, an Integer array {1, 2,
        ' 3} becomes three new wrappers at indexes 0 to 2. Elements that are already VB6Variant
        ' are reused, not wrapped again.
        If TypeOf value Is Array Then
            With DirectCast(value, Array)
                If .Rank = 1 Then
                    Dim tmp(.GetUpperBound(0)) As VB6Variant
                    For i As Integer = 0 To tmp.GetUpperBound(0)
                        tmp(i) = CVar6(.GetValue(i))
                    Next
                    Return tmp
                End If
                If .Rank = 2 Then
                    Dim tmp(.GetUpperBound(0), .GetUpperBound(1)) As VB6Variant
                    For i As Integer = 0 To tmp.GetUpperBound(0)
                        For j As Integer = 0 To tmp.GetUpperBound(1)
                            tmp(i, j) = CVar6(.GetValue(i, j))
                        Next
                    Next
                    Return tmp
                End If
                If .Rank = 3 Then
                    Dim tmp(.GetUpperBound(0), .GetUpperBound(1), .GetUpperBound(2)) As VB6Variant
                    For i As Integer = 0 To tmp.GetUpperBound(0)
                        For j As Integer = 0 To tmp.GetUpperBound(1)
                            For k As Integer = 0 To tmp.GetUpperBound(2)
                                tmp(i, j, k) = CVar6(.GetValue(i, j, k))
                            Next
                        Next
                    Next
                    Return tmp
                End If
            End With
        End If
        ' This is the same conversion for the module's IVB6Array type, using its Rank, UBound and
        ' GetValue members. The copy is always a zero-based .NET array sized from UBound.
        If TypeOf value Is IVB6Array Then
            With DirectCast(value, IVB6Array)
                If .Rank = 1 Then
                    Dim tmp(.UBound(0)) As VB6Variant
                    For i As Integer = 0 To tmp.GetUpperBound(0)
                        tmp(i) = CVar6(.GetValue(i))
                    Next
                    Return tmp
                End If
                If .Rank = 2 Then
                    Dim tmp(.UBound(0), .UBound(1)) As VB6Variant
                    For i As Integer = 0 To tmp.GetUpperBound(0)
                        For j As Integer = 0 To tmp.GetUpperBound(1)
                            tmp(i, j) = CVar6(.GetValue(i, j))
                        Next
                    Next
                    Return tmp
                End If
                If .Rank = 3 Then
                    Dim tmp(.UBound(0), .UBound(1), .UBound(2)) As VB6Variant
                    For i As Integer = 0 To tmp.GetUpperBound(0)
                        For j As Integer = 0 To tmp.GetUpperBound(1)
                            For k As Integer = 0 To tmp.GetUpperBound(2)
                                tmp(i, j, k) = CVar6(.GetValue(i, j, k))
                            Next
                        Next
                    Next
                    Return tmp
                End If
            End With
        End If
        ' Rank 4 or higher, and any value that matched none of the shapes above, reach this call.
        ' If it returns, the result is Nothing.
        VB6Errors.TypeMismatch()
        Return Nothing
    End Function

    ''' <summary>
    ''' The strongly typed overload does no Null handling and passes straight to DateAdd.
    ''' </summary>
    Public Function DateAdd6(ByVal Interval As Microsoft.VisualBasic.DateInterval, ByVal Number As Double, ByVal DateValue As DateTime) As DateTime
        Return DateAdd(Interval, Number, DateValue)
    End Function

    ''' <summary>
    ''' The string-interval overload unwraps a VB6Variant date first and sends Null to
    ''' VB6Errors.InvalidUseOfNull instead of letting DateAdd fail on DBNull.
    ''' </summary>
    Public Function DateAdd6(ByVal Interval As String, ByVal Number As Double, ByVal DateValue As Object) As DateTime
        If (CheckIsNull(DateValue)) Then VB6Errors.InvalidUseOfNull()
        Return DateAdd(Interval, Number, DateValue)
    End Function

    ''' <summary>
    ''' The typed overload has no Null check. The first-day-of-week and first-week-of-year defaults,
    ''' Sunday and Jan1, are passed on to DateDiff.
    ''' </summary>
    Public Function DateDiff6(ByVal Interval As Microsoft.VisualBasic.DateInterval, ByVal Date1 As DateTime, ByVal Date2 As DateTime, Optional ByVal DayOfWeek As Microsoft.VisualBasic.FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Optional ByVal WeekOfYear As Microsoft.VisualBasic.FirstWeekOfYear = Microsoft.VisualBasic.FirstWeekOfYear.Jan1) As Long
        Return DateDiff(Interval, Date1, Date2, DayOfWeek, WeekOfYear)
    End Function

    Public Function DateDiff6(ByVal Interval As String, ByVal Date1 As Object, ByVal Date2 As Object, Optional ByVal DayOfWeek As Microsoft.VisualBasic.FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Optional ByVal WeekOfYear As Microsoft.VisualBasic.FirstWeekOfYear = Microsoft.VisualBasic.FirstWeekOfYear.Jan1) As Long
        ' OrElse stops at the first Null, so Date2 is unwrapped only when Date1 is not Null.
        If (CheckIsNull(Date1) OrElse CheckIsNull(Date2)) Then VB6Errors.InvalidUseOfNull()
        Return DateDiff(Interval, Date1, Date2, DayOfWeek, WeekOfYear)
    End Function

    ''' <summary>
    ''' The typed overload passes its arguments straight through to DatePart.
    ''' </summary>
    Public Function DatePart6(ByVal Interval As Microsoft.VisualBasic.DateInterval, ByVal DateValue As DateTime, Optional ByVal FirstDayOfWeekValue As Microsoft.VisualBasic.FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Optional ByVal FirstWeekOfYearValue As Microsoft.VisualBasic.FirstWeekOfYear = Microsoft.VisualBasic.FirstWeekOfYear.Jan1) As Integer
        Return DatePart(Interval, DateValue, FirstDayOfWeekValue, FirstWeekOfYearValue)
    End Function

    Public Function DatePart6(ByVal Interval As String, ByVal DateValue As Object, Optional ByVal DayOfWeek As Microsoft.VisualBasic.FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Optional ByVal WeekOfYear As Microsoft.VisualBasic.FirstWeekOfYear = Microsoft.VisualBasic.FirstWeekOfYear.Jan1) As Integer
        ' A Null date goes to InvalidUseOfNull. Otherwise the unwrapped value reaches DatePart.
        If (CheckIsNull(DateValue)) Then VB6Errors.InvalidUseOfNull()
        Return DatePart(Interval, DateValue, DayOfWeek, WeekOfYear)
    End Function

    ''' <summary>
    ''' Null propagates as ReturnedNullValue. A String looks up a variable by name. Any other value
    ''' is converted to Integer and looks up the entry at that position.
    ''' </summary>
    Public Function Environ6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        ' The choice depends on the runtime type after unwrapping, so the String "3" is looked up
        ' as a variable name, while the Integer 3 selects the third entry.
        If TypeOf obj Is String Then Return Environ(obj.ToString())
        Return Environ(CType(obj, Integer))
    End Function

    ''' <summary>
    ''' Null goes to InvalidUseOfNull. Fix truncates toward zero, so -2.5 gives -2, unlike Int6.
    ''' </summary>
    Public Function Fix6(ByVal obj As Object) As Object
        If (CheckIsNull(obj)) Then VB6Errors.InvalidUseOfNull()
        Return Fix(obj)
    End Function

    ''' <summary>
    ''' NumDigitsAfterDecimal -1 and TriState.UseDefault defer to the regional settings. Null goes
    ''' to InvalidUseOfNull before FormatCurrency runs.
    ''' </summary>
    Public Function FormatCurrency6(ByVal Expression As Object, Optional ByVal NumDigitsAfterDecimal As Integer = -1, Optional ByVal IncludeLeadingDigit As _
            Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.UseDefault, Optional ByVal UseParensForNegativeNumbers As _
            Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.UseDefault, Optional ByVal GroupDigits As Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.UseDefault) As String
        If (CheckIsNull(Expression)) Then VB6Errors.InvalidUseOfNull()
        Return FormatCurrency(Expression, NumDigitsAfterDecimal, IncludeLeadingDigit, UseParensForNegativeNumbers, GroupDigits)
    End Function

    ''' <summary>
    ''' Same Null rule as FormatCurrency6. The remaining arguments are forwarded unchanged to
    ''' FormatNumber.
    ''' </summary>
    Public Function FormatNumber6(ByVal Expression As Object, Optional ByVal NumDigitsAfterDecimal As Integer = -1, Optional ByVal IncludeLeadingDigit As _
            Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.UseDefault, Optional ByVal UseParensForNegativeNumbers As _
            Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.UseDefault, Optional ByVal groupDigits As Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.UseDefault) As String
        If (CheckIsNull(Expression)) Then VB6Errors.InvalidUseOfNull()
        Return FormatNumber(Expression, NumDigitsAfterDecimal, IncludeLeadingDigit, UseParensForNegativeNumbers, groupDigits)
    End Function

    ''' <summary>
    ''' Same Null rule. FormatPercent multiplies the value by 100 before formatting, so 0.25 shows
    ''' as 25%.
    ''' </summary>
    Public Function FormatPercent6(ByVal Expression As Object, Optional ByVal NumDigitsAfterDecimal As Integer = -1, Optional ByVal IncludeLeadingDigit As _
            Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.UseDefault, Optional ByVal UseParensForNegativeNumbers As _
            Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.UseDefault, Optional ByVal GroupDigits As Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.UseDefault) As String
        If (CheckIsNull(Expression)) Then VB6Errors.InvalidUseOfNull()
        Return FormatPercent(Expression, NumDigitsAfterDecimal, IncludeLeadingDigit, UseParensForNegativeNumbers, GroupDigits)
    End Function

    ''' <summary>
    ''' Unwraps one level of the module's wrapper types, taking Value from a VB6Variant or fixed
    ''' string and ToString from an AutoStringBuilder. Any other value, including Nothing, is
    ''' returned as it is. A VB6Variant whose Value is itself a wrapper is not unwrapped further.
    ''' </summary>
    Public Function GetVB6VariantValue(ByVal value As Object) As Object
        If (value IsNot Nothing) Then
            If TypeOf value Is VB6Variant Then
                Return DirectCast(value, VB6Variant).Value
            ElseIf TypeOf value Is IVB6FixedString Then
                Return DirectCast(value, IVB6FixedString).Value
            ElseIf TypeOf value Is AutoStringBuilder Then
                Return DirectCast(value, AutoStringBuilder).ToString()
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Null propagates. Otherwise Hex formats the unwrapped number, so 255 gives "FF".
    ''' </summary>
    Public Function Hex6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Hex(obj)
    End Function

    ''' <summary>
    ''' Null goes to InvalidUseOfNull. Int rounds toward negative infinity, so -2.5 gives -3,
    ''' whereas Fix6 gives -2.
    ''' </summary>
    Public Function Int6(ByVal obj As Object) As Object
        If (CheckIsNull(obj)) Then VB6Errors.InvalidUseOfNull()
        Return Int(obj)
    End Function

    ''' <summary>
    ''' Chosen when the argument is statically typed VB6Variant. The wrapper decides for itself.
    ''' </summary>
    Public Function IsEmpty6(ByVal var As VB6Variant) As Boolean
        Return var.IsEmpty
    End Function

    ''' <summary>
    ''' Arguments typed Object come here. A wrapper found at runtime still defers to its own
    ''' IsEmpty. Otherwise a value counts as Empty if it equals Empty6 (which
    ''' SetNullEmptyMissingValues may have changed), equals the empty marker, or is Nothing.
    ''' </summary>
    Public Function IsEmpty6(ByVal obj As Object) As Boolean
        If TypeOf obj Is VB6Variant Then Return DirectCast(obj, VB6Variant).IsEmpty
        Return Object.Equals(Empty6, obj) OrElse MissingEmpty6.Equals(obj) OrElse obj Is Nothing
    End Function

    ''' <summary>
    ''' A wrapper defers to its IsMissing. A zero-length array always counts as missing. Any other
    ''' value counts only if it is the missing marker or equals Missing6. For example, New Object()
    ''' {} gives True, "abc" gives False, and Nothing gives False.
    ''' </summary>
    Public Function IsMissing6(ByVal value As Object) As Boolean
        If TypeOf value Is VB6Variant Then
            Return DirectCast(value, VB6Variant).IsMissing
        Else
            Dim arr As Array = TryCast(value, Array)
            ' A value that is not an array, or an array with at least one element, must match a
            ' missing marker to reach the final True.
            If arr Is Nothing OrElse arr.Length <> 0 Then
                If Not (MissingValue6.Equals(value) OrElse Missing6.Equals(value)) Then Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Chosen when the argument is statically typed VB6Variant, and delegates to its IsNull.
    ''' </summary>
    Public Function IsNull6(ByVal var As VB6Variant) As Boolean
        Return var.IsNull
    End Function

    ''' <summary>
    ''' Checked in order: the wrapper's own IsNull; equality with Null6 or the null marker; a DBNull
    ''' or DAONull instance; then, for objects, the object's default member. Nothing gives False
    ''' while Null6 is DBNull.Value.
    ''' </summary>
    Public Function IsNull6(ByVal obj As Object) As Boolean
        If TypeOf obj Is VB6Variant Then
            Return DirectCast(obj, VB6Variant).IsNull
        ElseIf Object.Equals(Null6, obj) OrElse MissingNull6.Equals(obj) Then
            Return True
        ElseIf obj IsNot Nothing Then
            ' This catches DBNull instances even after Null6 has been replaced with something
            ' else.
            If TypeOf obj Is DBNull Then
                Return True
            End If
            If TypeOf obj Is DAONull Then
                Return True
            End If
            ' GetDefaultMember6 is asked for the object's default value, and that value is tested
            ' recursively. For example, an object whose default member yields DBNull counts as
            ' Null.
            If IsObject6(obj) Then
                Dim var As Object = GetDefaultMember6(obj)
                ' If the default member returns the object itself, the recursion stops here, which
                ' prevents endless recursion.
                If Not Object.ReferenceEquals(obj, var) Then
                    Return IsNull6(var)
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Nothing counts as an object, following VB6's rule for an unset object reference. A wrapper
    ''' is an object when its VarType is Object or DataObject. Any other value counts when it is a
    ''' reference type other than String or an array and is not Null, DBNull or Empty. For example,
    ''' a class instance gives True, while 5, "x" and New Integer() {} give False.
    ''' </summary>
    Public Function IsObject6(ByVal value As Object) As Boolean
        If value Is Nothing Then
            Return True
        ElseIf TypeOf value Is VB6Variant Then
            Dim var As VB6Variant = DirectCast(value, VB6Variant)
            Return var.VarType = Microsoft.VisualBasic.VariantType.Object OrElse var.VarType = Microsoft.VisualBasic.VariantType.DataObject
        ElseIf Not (Object.Equals(Null6, value) OrElse MissingNull6.Equals(value) OrElse TypeOf value Is DBNull OrElse IsEmpty6(value)) Then
            Dim typ As Type = value.GetType()
            ' IsValueType makes boxed numbers, dates and Booleans non-objects.
            Return (typ IsNot GetType(String) AndAlso Not typ.IsValueType AndAlso Not typ.IsArray)
        End If
        Return False
    End Function

    ''' <summary>
    ''' For compatibility purposes, always return False
    ''' </summary>
    Public Function IsObject6(ByVal value As String) As Boolean
        ' Overload resolution picks this for arguments statically typed String, so a String
        ' variable holding Nothing gives False, whereas the same Nothing passed as Object gives
        ' True.
        Return False
    End Function

    ''' <summary>
    ''' Null propagates as ReturnedNullValue. Any other value is unwrapped and lower-cased by LCase.
    ''' </summary>
    Public Function LCase6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return LCase(obj)
    End Function

    ''' <summary>
    ''' The string is checked before the length, and the first Null found is returned, so
    ''' Left6(Null, 3) and Left6("abc", Null) both give ReturnedNullValue. Otherwise Left6("abcdef",
    ''' 2) gives "ab".
    ''' </summary>
    Public Function Left6(ByVal obj As Object, ByVal length As Object) As Object
        If CheckIsNull(obj) Then Return obj
        If CheckIsNull(length) Then Return length
        Return Left(obj, length)
    End Function

    ''' <summary>
    ''' Null propagates. Otherwise only leading spaces are removed.
    ''' </summary>
    Public Function LTrim6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return LTrim(obj)
    End Function

    ''' <summary>
    ''' Start is 1-based, so Mid6("abcdef", 3) gives "cdef". A Null string or start returns
    ''' ReturnedNullValue, with the string checked first.
    ''' </summary>
    Public Function Mid6(ByVal obj As Object, ByVal start As Object) As Object
        If CheckIsNull(obj) Then Return obj
        If CheckIsNull(start) Then Return start
        Return Mid(obj, start)
    End Function

    ''' <summary>
    ''' The checks run in order: string, start, length. For example, Mid6("abcdef", 2, 3) gives
    ''' "bcd".
    ''' </summary>
    Public Function Mid6(ByVal obj As Object, ByVal start As Object, ByVal length As Object) As Object
        If CheckIsNull(obj) Then Return obj
        If CheckIsNull(start) Then Return start
        If CheckIsNull(length) Then Return length
        Return Mid(obj, start, length)
    End Function

    ''' <summary>
    ''' Null propagates. Otherwise Oct formats the unwrapped number, so 8 gives "10".
    ''' </summary>
    Public Function Oct6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Oct(obj)
    End Function

    ''' <summary>
    ''' Same Null order as Left6. Right6("abcdef", 2) gives "ef".
    ''' </summary>
    Public Function Right6(ByVal obj As Object, ByVal length As Object) As Object
        If CheckIsNull(obj) Then Return obj
        If CheckIsNull(length) Then Return length
        Return Right(obj, length)
    End Function

    ''' <summary>
    ''' Null propagates. Otherwise only trailing spaces are removed.
    ''' </summary>
    Public Function RTrim6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return RTrim(obj)
    End Function

    ''' <summary>
    ''' Replaces the shared Null6, Empty6 and Missing6 values for every later call in the program.
    ''' The defaults are the marker strings themselves, so an omitted argument matches its marker
    ''' and leaves that field as it is. Passing a value replaces the field even if the value is
    ''' Nothing.
    ''' </summary>
    Public Sub SetNullEmptyMissingValues(Optional ByVal nullValue As Object = "(Null Value)" & vbVerticalTab & vbFormFeed, Optional ByVal emptyValue As Object = "(Empty Value)" & vbVerticalTab & vbFormFeed, Optional ByVal missingValue As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed)
        If Not MissingNull6.Equals(nullValue) Then
            ' TryCast accepts only a DBNull. Any other value leaves Null6 as Nothing, after which
            ' IsNull6 treats Nothing as Null.
            Null6 = TryCast(nullValue, DBNull)
        End If
        If Not MissingEmpty6.Equals(emptyValue) Then
            ' Empty6 accepts any object. For example, passing 0 makes IsEmpty6(0) return True and
            ' makes FixOptionalParameter6 produce 0 for the empty marker.
            Empty6 = emptyValue
        End If
        If Not MissingValue6.Equals(missingValue) Then
            ' TryCast accepts only a Reflection.Missing. Any other value sets Missing6 to Nothing.
            Missing6 = TryCast(missingValue, System.Reflection.Missing)
        End If
    End Sub

    ''' <summary>
    ''' Null propagates. Otherwise the unwrapped count is given to Space, so 3 gives three spaces.
    ''' </summary>
    Public Function Space6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Space(obj)
    End Function

    ''' <summary>
    ''' Null propagates. Otherwise both leading and trailing spaces are removed.
    ''' </summary>
    Public Function Trim6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Trim(obj)
    End Function

    ''' <summary>
    ''' Null propagates as ReturnedNullValue. Any other value is unwrapped and upper-cased by UCase.
    ''' </summary>
    Public Function UCase6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return UCase(obj)
    End Function

    ''' <summary>
    ''' Null goes to InvalidUseOfNull instead of propagating, because the result is a Double. Val
    ''' reads leading numeric text, so "12abc" gives 12.
    ''' </summary>
    Public Function Val6(ByVal obj As Object) As Double
        If (CheckIsNull(obj)) Then VB6Errors.InvalidUseOfNull()
        Return Val(obj)
    End Function

#End Region

End Module
#End If
