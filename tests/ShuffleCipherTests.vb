''' <summary>
''' xUnit tests of ShuffleCipher: round trips of Coding then Decoding, a hand-built code, and the
''' error strings returned for empty, overlong or malformed input.
''' </summary>
Public Class ShuffleCipherTests
    Private ReadOnly cipher As New ShuffleCipher()

    ''' <summary>
    ''' The second case holds accented letters and a euro sign, which must survive the round trip.
    ''' </summary>
    <Theory>
    <InlineData("Hello World")>
    <InlineData("Café für Zoë: 5€")>
    Public Sub EncodedMessageDecodesBack(message As String)
        Assert.Equal(message, cipher.Decoding(cipher.Coding(message)))
    End Sub

    <Fact>
    Public Sub HandMadeCodeDecodes()
        'two rows: row letter "e", then the rows of "e" (length 2), "Gh" ("Hi" shifted) and one fill "x" laid by columns
        Assert.Equal("Hi", cipher.Decoding("eehGx"))
    End Sub

    <Fact>
    Public Sub EveryLengthComesBackForEveryRowCount()
        Dim sample = "The quick brown fox jumps over 13 lazy dogs; PACK MY BOX WITH 5 DOZEN JUGS!"
        ' Lengths 1 to 62 cover every accepted length; 63 already yields the overlen string.
        For length = 1 To 62
            Dim message = Left(sample, length)
            For attempt = 1 To 1000
                Assert.Equal(message, cipher.Decoding(cipher.Coding(message)))
            Next
        Next
    End Sub

    <Fact>
    Public Sub BadInputGivesErrorStrings()
        Assert.Equal("exception 0-len", cipher.Coding(""))
        Assert.Equal("exception 0-len", cipher.Decoding(""))
        Assert.Equal("exception overlen", cipher.Coding(New String("a"c, 63)))
        Assert.Equal("exception overlen", cipher.Coding(New String("a"c, 40000)))
        ' The hand-made code from above with one letter replaced by '#'.
        Assert.Equal("exception wcode", cipher.Decoding("e#hGx"))
    End Sub
End Class
