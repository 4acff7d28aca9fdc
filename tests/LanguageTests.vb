Public Class LanguageTests

    <Fact>
    Public Sub StringFunctionsWorkAsInClassicVB()
        Assert.Equal("ab", VB6Helpers.Left("abcde", 2))
        Assert.Equal("bcd", VB6Helpers.Mid("abcde", 2, 3))
        Assert.Equal("de", VB6Helpers.Right("abcde", 2))
        Assert.Equal(3, VB6Helpers.Instr("abcabc", "ca"))
        Assert.Equal(4, VB6Helpers.InstrRev("abcabc", "a"))
        Assert.Equal("xbcxbc", VB6Helpers.Replace("abcabc", "a", "x"))
        Dim parts As String() = VB6Helpers.Split("a,b,c", ",")
        Assert.Equal(2, UBound(parts))
        Assert.Equal("a-b-c", VB6Helpers.Join(parts, "-"))
        Assert.Equal("Hello World", VB6Helpers.StrConv("hELLO wORLD", VbStrConv.ProperCase))
        Assert.Equal("AB", VB6Helpers.StrConv(New Byte() {97, 0, 98, 0}, VbStrConv.Uppercase))
        Assert.Equal("0012.50", VB6Helpers.Format(12.5, "0000.00"))
        Dim s As String = "xxxxx"
        VB6Helpers.LSet(s, "ab")
        Assert.Equal("ab   ", s)
        VB6Helpers.RSet(s, "ab")
        Assert.Equal("   ab", s)
        Dim fixed As New VB6FixedString(4)
        fixed.Value = "ab"
        Assert.Equal("ab  ", fixed.Value)
        fixed.Value = "abcdef"
        Assert.Equal("abcd", CStr(fixed))
    End Sub

    <Fact>
    Public Sub StringEdgeCasesFollowTheClassicRules()
        ' Mid past the end gives "", InStr honours the compare mode and a start position.
        Assert.Equal("", VB6Helpers.Mid("abc", 5))
        Assert.Equal("c", VB6Helpers.Mid("abc", 3, 10))
        Assert.Equal(0, VB6Helpers.Instr("Hello", "LL"))
        Assert.Equal(3, VB6Helpers.Instr("Hello", "LL", CompareMethod.Text))
        Assert.Equal(5, VB6Helpers.Instr(3, "abcabc", "bc"))
        Assert.Equal(1, VB6Helpers.InstrRev("abcabc", "a", 3))
        Assert.Equal(0, VB6Helpers.InstrB(10, "AB", "B"))
        ' Replace returns the string from start on, with count limiting the replacements.
        Assert.Equal("cxbca", VB6Helpers.Replace("abcabca", "a", "x", 3, 1))
        Assert.Equal("xBxB", VB6Helpers.Replace("aBAB", "a", "x", , , CompareMethod.Text))
        ' Split of "" gives an empty array; Limit keeps the rest in the last element.
        Assert.Equal(-1, UBound(VB6Helpers.Split("")))
        Assert.Equal({"a", "b,c"}, VB6Helpers.Split("a,b,c", ",", 2))
        Assert.Equal({"a", "b"}, VB6Helpers.Split("aXb", "x", , CompareMethod.Text))
        ' Join without a delimiter uses one space.
        Assert.Equal("a b", VB6Helpers.Join({"a", "b"}))
        ' LSet and RSet cut a longer value to the variable's length.
        Dim s As String = "12345"
        VB6Helpers.LSet(s, "abcdefg")
        Assert.Equal("abcde", s)
        s = "12345"
        VB6Methods.RSet6(s, "abcdefg")
        Assert.Equal("abcde", s)
        ' The Null-aware forms hand Null on instead of failing.
        Assert.True(VB6Helpers.IsNull(VB6VariantMethods.Left6(DBNull.Value, 2)))
        Assert.True(VB6Helpers.IsNull(VB6VariantMethods.Mid6("abc", DBNull.Value)))
        Assert.Equal("bc", VB6VariantMethods.Mid6("abc", 2))
        ' A new fixed string holds null characters; assigned text is padded with spaces.
        Assert.Equal(New String(ChrW(0), 3), New VB6FixedString(3).Value)
        ' LSet copies one structure into another, string fields included.
        Dim p As New Point3 With {.X = 7, .Name = "seven"}, q As Point3
        VB6Helpers.LSet(q, p)
        Assert.Equal("seven", q.Name)
    End Sub

    <Fact>
    Public Sub VariantsComputeCompareAndConvert()
        Dim a As New VB6Variant(2)
        Dim b As New VB6Variant("3")
        Assert.Equal(5.0, CDbl((a + b).Value))
        Assert.Equal(6, CInt((a * 3).Value))
        Assert.True(CBool(a < b))
        Assert.Equal(VariantType.Integer, VB6Helpers.VarType(a))
        Assert.Equal(VariantType.String, VB6Helpers.VarType(b))
        Assert.Equal("Long", VB6Helpers.TypeName(a))
        Assert.Equal("String", VB6Helpers.TypeName(b))
        Assert.Equal(4, VB6Helpers.CInt(3.5))
        Assert.Equal(2, VB6Helpers.CInt(2.5))
        Dim v As VB6Variant = VB6Helpers.CVar(7)
        Assert.Equal(7, CInt(v.Value))
        Assert.Equal("7", VB6Methods.CStr6(v))
        Assert.True(CBool(New VB6Variant("b") = New VB6Variant("b"c)))
        Assert.True(VB6Helpers.IsNull(VB6Variant.Null))
        Assert.True(VB6Helpers.IsEmpty(New VB6Variant()))
        Assert.False(VB6Helpers.IsEmpty(a))
        ' Assigning to an object sets its default member, also when the object is in a variant.
        Dim txt As New VB6TextBox
        VB6SpecialMethods.SetDefaultMember6(txt, "hello")
        Assert.Equal("hello", txt.Text)
        VB6SpecialMethods.SetDefaultMember6(New VB6Variant(txt), "again")
        Assert.Equal("again", txt.Text)
    End Sub

    <Fact>
    Public Sub VariantOperatorsWidenAndKeepClassicResults()
        ' Not of Empty is -1; Not widens with the value instead of overflowing.
        Assert.Equal(-1, CInt((Not New VB6Variant()).Value))
        Assert.Equal(-100001, CInt((Not New VB6Variant(100000)).Value))
        Assert.Equal(-5000000001L, CLng((Not New VB6Variant(5000000000L)).Value))
        ' A numeric string added to a date is a day count with its fraction.
        Assert.Equal(#3/2/2024 12:00:00 PM#, CDate((New VB6Variant(#3/1/2024#) + "1.5").Value))
        Assert.Equal("ab", CStr(("a" + New VB6Variant("b"c)).Value))
        ' Or with True sets all bits.
        Assert.Equal(-1, CInt((New VB6Variant(5) Or True).Value))
        Assert.Equal(-1, CInt((New VB6Variant(5) Or New VB6Variant(True)).Value))
        Assert.Equal(1, CInt((New VB6Variant(100001) Mod 2S).Value))
        ' Empty times a number is the number 0, not Empty.
        Dim r As VB6Variant = New VB6Variant() * CByte(3)
        Assert.False(VB6Helpers.IsEmpty(r))
        Assert.Equal(0, CInt(r.Value))
    End Sub

    <Fact>
    Public Sub NullPropagatesAndEmptyActsAsZeroOrEmptyText()
        Dim nul As VB6Variant = VB6Variant.Null
        Dim emp As New VB6Variant()
        Assert.True(VB6Helpers.IsNull(nul + 1))
        Assert.True(VB6Helpers.IsNull(nul * 2))
        Assert.True(VB6Helpers.IsNull(nul = 1))
        Assert.True(VB6Helpers.IsNull(-nul))
        Assert.Equal(1, CInt((emp + 1).Value))
        Assert.True(CBool(emp = 0))
        Assert.Equal("x", New VB6Variant("x") & nul)
        Assert.True(VB6Helpers.IsNull(nul & nul))
        Assert.True(VB6Helpers.IsEmpty(VB6Variant.Empty))
        Assert.True(VB6Helpers.IsEmpty(New VB6Variant(emp)))
        Assert.True(VB6Helpers.IsMissing(VB6Helpers.Missing))
        Assert.False(VB6Helpers.IsMissing(5))
        Assert.Equal("Null", VB6Helpers.TypeName(nul))
        Assert.Equal("Empty", VB6Helpers.TypeName(emp))
        Assert.Equal(VariantType.Null, VB6Helpers.VarType(nul))
        ' Using Null where a number is needed is error 94; text that is no number is 13.
        Assert.Equal(94, ErrNumber(Sub() VB6VariantMethods.Val6(DBNull.Value)))
        Assert.Equal(13, ErrNumber(Sub()
                                   Dim r = New VB6Variant("abc") + 1
                               End Sub))
    End Sub

    Private Structure Point3
        Public X As Integer
        Public Name As String
    End Structure

    <Fact>
    Public Sub ArraysKeepLowerBoundsAndPreserveValues()
        Dim arr As New VB6Array(Of Integer)(5, 7)
        arr(5) = 50
        arr(7) = 70
        Assert.Equal(5, VB6Helpers.LBound(arr))
        Assert.Equal(7, VB6Helpers.UBound(arr))
        VB6Helpers.RedimPreserve(arr, 5, 9)
        Assert.Equal(50, arr(5))
        Assert.Equal(70, arr(7))
        Assert.Equal(9, VB6Helpers.UBound(arr))
        VB6Helpers.Redim(arr, 1, 3)
        Assert.Equal(0, arr(1))
        Assert.Equal(1, VB6Helpers.LBound(arr))
        VB6Helpers.Erase(arr)
        Assert.Null(arr)
        Dim pts(2) As Point3
        pts(1).X = 4
        pts(1).Name = "b"
        VB6Helpers.RedimPreserve(pts, 0, 4)
        Assert.Equal(4, pts(1).X)
        Assert.Equal("b", pts(1).Name)
        Assert.Equal(4, VB6Helpers.UBound(pts))
        ' An array of disposable elements that was never dimensioned disposes without error.
        Call New VB6Array(Of IDisposable)().Dispose()
    End Sub

    <Fact>
    Public Sub ArrayBoundsAndRedimRules()
        Dim grid As New VB6Array(Of String)(1, 2, 10, 12)
        grid(2, 11) = "x"
        Assert.Equal(10, VB6Helpers.LBound(grid, 2))
        Assert.Equal(12, VB6Helpers.UBound(grid, 2))
        ' Preserve may grow the last dimension only.
        VB6Helpers.RedimPreserve(grid, 1, 2, 10, 14)
        Assert.Equal("x", grid(2, 11))
        Assert.Equal(9, ErrNumber(Sub() VB6Helpers.RedimPreserve(grid, 1, 3, 10, 14)))
        ' Out-of-range subscripts and dimensions raise error 9.
        Assert.Equal(9, ErrNumber(Sub()
                                  Dim x = grid(3, 10)
                              End Sub))
        Assert.Equal(9, ErrNumber(Sub() VB6Helpers.UBound(grid, 3)))
        Assert.Equal(9, ErrNumber(Sub() VB6Helpers.LBound(grid, 0)))
        Assert.Equal(9, ErrNumber(Sub() VB6Helpers.UBound(Nothing)))
        ' A variant array grows and keeps its values.
        Dim v As New VB6Variant(New Integer() {1, 2})
        VB6Helpers.RedimPreserve(v, 0, 3)
        Assert.Equal(3, VB6Helpers.UBound(v))
        Assert.Equal(2, VB6Helpers.CInt(DirectCast(v.Value, Array).GetValue(1)))
        Dim o As Object = New String() {"a", "b"}
        VB6Helpers.Erase(o)
        Assert.Null(o)
    End Sub

    <Fact>
    Public Sub CollectionsAndDictionariesStoreByKeyAndIndex()
        Dim col As New VB6Collection
        col.Add("one", "k1")
        col.Add("three", "k3")
        col.Add("two", "k2", , "k1")
        col.Add("zero", , 1)
        Assert.Equal(4, col.Count)
        Assert.Equal("two", col("K2"))
        Assert.Equal("zero", col(1))
        Assert.Equal("two", col(3))
        col.Remove("k1")
        Dim seen As New List(Of Object)
        For Each item In col
            seen.Add(item)
        Next
        Assert.Equal(New Object() {"zero", "two", "three"}, seen.ToArray())
        Dim dict As New VB6Dictionary
        dict.Add("a", 1)
        dict.Add("b", 2)
        Assert.True(dict.Exists("a"))
        Assert.False(dict.Exists("A"))
        Assert.Equal(New Object() {"a", "b"}, dict.Keys())
        Assert.Equal(New Object() {1, 2}, dict.Items())
        dict.Remove("a")
        Assert.Equal(1, dict.Count)
    End Sub

    <Fact>
    Public Sub CollectionAndDictionaryErrorsAndModes()
        Dim col As New VB6Collection
        col.Add(1, "a")
        Assert.Equal(457, ErrNumber(Sub() col.Add(2, "A")))
        Assert.Equal(5, ErrNumber(Sub()
                                  Dim x = col("missing")
                              End Sub))
        Assert.Equal(9, ErrNumber(Sub()
                                  Dim x = col(2)
                              End Sub))
        Assert.Equal(5, ErrNumber(Sub() col.Add(3, , 1, 1)))
        ' Keys stay right after removals in the middle and at the end.
        Dim c2 As New VB6Collection
        For Each k In {"a", "b", "c", "d"}
            c2.Add(k, k)
        Next
        c2.Remove(1)
        c2.Remove(3)
        Assert.Equal("b", c2("b"))
        Assert.Equal("c", c2("c"))
        DirectCast(c2, IList).RemoveAt(0)
        Assert.Equal("c", c2("c"))
        Dim c6 As New Collection6
        c6.Add("x", "kx")
        c6.Add("w", , "kx")
        Assert.Equal("w", c6(1))
        Assert.Equal("x", c6("KX"))
        Dim cv As New VB6CollectionVariant
        cv.Add(5, "n")
        Assert.Equal(5, CInt(cv("n").Value))
        ' Text compare mode matches keys regardless of case, and can be set only while empty.
        Dim dict As New VB6Dictionary
        dict.CompareMode = Scripting.CompareMethod.TextCompare
        dict.Add("Key", 1)
        Assert.True(dict.Exists("KEY"))
        Assert.Equal(457, ErrNumber(Sub() dict.Add("key", 2)))
        Assert.Equal(5, ErrNumber(Sub() dict.CompareMode = Scripting.CompareMethod.BinaryCompare))
        Assert.Equal(32811, ErrNumber(Sub() dict.Remove("none")))
        ' Renaming a key to one in use fails and keeps the entry.
        dict.Add("a", 1)
        dict.Add("b", 2)
        Assert.Equal(457, ErrNumber(Sub() dict.Key("a") = "b"))
        Assert.Equal(3, dict.Count)
        Assert.Equal(1, CInt(dict("a")))
        ' Numbers of different types are the same key; reading a missing key adds it.
        dict.Add(1, "n")
        Assert.True(dict.Exists(1.0))
        Assert.Equal("", dict("new"))
        Assert.True(dict.Exists("new"))
        Dim dv As New VB6DictionaryVariant
        dv.Add("v", 3)
        Assert.Equal(3, CInt(dv("v").Value))
    End Sub

    <Fact>
    Public Sub VariantIntegerDivisionDropsTheFraction()
        Assert.Equal(3.0, CDbl((New VB6Variant(7) \ New VB6Variant(2)).Value))
        Assert.Equal(3.0, CDbl((New VB6Variant(17) \ New VB6Variant(5)).Value))
        Assert.Equal(3.0, CDbl((20 \ New VB6Variant(6)).Value))
    End Sub

    <Fact>
    Public Sub VariantDateMinusDateIsDaysAsDouble()
        Dim days As VB6Variant = New VB6Variant(#3/15/2024#) - New VB6Variant(#3/1/2024#)
        Assert.Equal(VariantType.Double, VB6Helpers.VarType(days))
        Assert.Equal(14.0, CDbl(days.Value))
    End Sub

    <Fact>
    Public Sub CollectionKeysStayRightAfterBeforeAndAfterInserts()
        Dim col As New VB6Collection
        col.Add(100, "a")
        col.Add(200, "b")
        col.Add(300, "c")
        col.Add(50, "z", "a")
        Assert.Equal({50, 100, 200, 300}, {"z", "a", "b", "c"}.Select(Function(k) CInt(col(k))).ToArray())
        Dim c2 As New VB6Collection
        c2.Add("north", "n")
        c2.Add("south", "s")
        c2.Add("east", "e", , "n")
        Assert.Equal("east", c2("e"))
        c2.Remove("s")
        Assert.Equal(New Object() {"north", "east"}, {c2(1), c2(2)})
        ' An insert through IList keeps keyed lookups on their elements.
        Dim c3 As New VB6Collection
        c3.Add("a", "a")
        c3.Add("b", "b")
        DirectCast(c3, IList).Insert(0, "x")
        Assert.Equal(New Object() {"a", "b"}, {c3("a"), c3("b")})
    End Sub

End Class
