''' <summary>
''' Checks the shared helper functions against fixed inputs with known results: Base64 and MD5
''' encodings, number parsing and formatting, padding, bit flags, distance, whitespace splitting and
''' control lookup by name. Each test calls static members directly and keeps only local state. The
''' control test nests a TextBox inside a Panel on a Form, so a match shows that the search goes
''' below the form's direct children.
''' </summary>
Public Class HelperTests

    <Fact>
    Public Sub Base64_RoundTripsAsciiText()
        Assert.Equal("aGVsbG8=", Base64.Encode("hello"))
        Assert.Equal("hello", Base64.Decode("aGVsbG8="))
        Assert.Equal("", Base64.EncodeFromBytes(New Byte() {}))
        Assert.Throws(Of FormatException)(Function() Base64.DecodeToBytes("not base64!"))
    End Sub

    <Fact>
    Public Sub MD5Helper_HashesUnicodeTextAndBytes()
        ' MD5 of the empty input, in both encodings.
        Assert.Equal("D41D8CD98F00B204E9800998ECF8427E", MD5Helper.GenerateHashCodeHEX(New Byte() {}))
        Assert.Equal("1B2M2Y8AsgTpgAmY7PhCfg==", MD5Helper.GenerateHashCode(New Byte() {}))
        Assert.Equal(MD5Helper.GenerateHashCodeHEX(System.Text.Encoding.Unicode.GetBytes("abc")), MD5Helper.GenerateHashCodeHEX("abc"))
        Assert.Equal(MD5Helper.GenerateHashCodeHEX("abc").Substring(8, 8), MD5Helper.GenerateShortHashCode("abc"))
        Assert.Equal(10, MD5Helper.GenerateShortHashCode10("a long name of more than sixteen").Length)
    End Sub

    <Fact>
    Public Sub Utils_ParsesAndFormatsInvariantNumbers()
        Assert.Equal(1.5, Utils.String2Double("1.5"))
        Assert.Equal(0.0, Utils.String2Double(""))
        Assert.Equal(0.0, Utils.String2Double("abc"))
        Assert.Equal(2, Utils.Format2DecPlaces("#,##0.00"))
        Assert.Equal(0, Utils.Format2DecPlaces("0"))
        Assert.Equal(0, Utils.DoubleCompare(0.1 + 0.2, 0.3))
        Assert.Equal(-1, Utils.DoubleCompare(1.0, 2.0))
    End Sub

    <Fact>
    Public Sub Utils_PadsAndTestsFlags()
        Assert.Equal("ab--", Utils.AddTrailingChar("ab", "-"c, 4))
        Assert.Equal("007", Utils.AddStartingChar("7", "0"c, 3))
        Assert.Equal("abcd", Utils.AddStartingChar("abcd", "0"c, 3))
        Assert.True(Utils.GetFlagStatus(5, 4))
        Assert.False(Utils.GetFlagStatus(5, 2))
        Assert.Equal(5, Utils.Distanza(New Point(0, 0), New Point(3, 4)))
        Assert.Equal(New String() {"a", "b"}, Utils.XmlSplit("a" & vbTab & " b "))
    End Sub

    <Fact>
    Public Sub Utils_FindsControlsByName()
        Using f As New Form()
            Dim inner As New Panel() With {.Name = "inner"}
            Dim box As New TextBox() With {.Name = "box"}
            inner.Controls.Add(box)
            f.Controls.Add(inner)
            Dim found As Control = Nothing
            Assert.True(Utils.FindControlByName(f, "box", found))
            Assert.Same(box, found)
            Assert.True(Utils.ControlExists(f, "inner"))
            Assert.False(Utils.ControlExists(f, "missing"))
        End Using
    End Sub

End Class
