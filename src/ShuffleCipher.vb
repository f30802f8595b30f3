''' <summary>
''' Scrambles short text so Decoding can restore it. Coding shifts each character code down by one
''' and puts a length marker in front. It pads the text with random alphanumerics and writes it
''' column by column into a grid of random height, then reads the grid row by row. A row-count
''' marker goes in front. Both functions share the class fields as scratch state, so one instance
''' should not run them at once.
''' </summary>
Public Class ShuffleCipher
    Friend _row As Short, _column As Short, _rowCount As Short, _textLength As Short, _columnCount As Short
    Friend fill As String
    Friend shaker(0, 0) As String
    Friend table() As String = New String() {"t", "D", "e", "h", "S", "B", "w", "Q", "s", "Z", "T", "o", "P", "l", _
     "p", "f", "q", "a", "n", "x", "r", "y", "i", "L", "z", "d", "C", "W", "R", "A", "b", "O", "u", "U", "j", "N", _
     "m", "F", "H", "v", "Y", "J", "M", "I", "X", "k", "g", "V", "E", "c", "K", "G", _
     "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "+"}
    Friend _currentChar, shiftedText As String

    Shared Sub New()
        'Asc and Chr need the ANSI code pages, which .NET has only once this provider is registered
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
    End Sub

    Function Coding(ByVal text As String) As String
        'a Short holds no longer length; anything over 62 is refused below
        _textLength = Math.Min(Len(text), 63)
        fill = ""
        If _textLength = 0 Then Return "exception 0-len"
        If _textLength > 62 Then Return "exception overlen"

        'fill message
        Randomize()
        _row = 1
Filling:
        ' Draws codes from 48 to just under 170, rounded on assignment to Short; codes outside
        ' digits and letters are redrawn by looping back.
        _column = Rnd() * 122 + 48
        If (_column >= 48 And _column <= 57) Or (_column >= 65 And _column <= 90) Or (_column >= 97 And _column <= 122) Then
            fill = fill & Chr(_column)
            _row += 1
            ' _row starts at 1, so fill ends with exactly 64 characters.
            If _row > 64 Then GoTo Filled
        End If
        GoTo Filling
Filled:
        'shift characters
        shiftedText = ""
        For Each _currentChar In text
            shiftedText = shiftedText & Chr(Asc(_currentChar) - 1)
        Next
        text = shiftedText
        shiftedText = ""
        'matrix calculate
        If _textLength <= 23 Then
            _rowCount = Rnd() * 9 + 2
            ' Conversion to Short rounds; for example, a rowCount of 4 gives 25/4 - 0.5 = 5.75, so
            ' 6 and seven columns.
            _columnCount = (25 / _rowCount) - 0.5

        ElseIf _textLength > 23 And _textLength <= 34 Then
            _rowCount = Rnd() * 12 + 3
            _columnCount = (36 / _rowCount) - 0.5

        ElseIf _textLength > 34 And _textLength <= 47 Then
            _rowCount = Rnd() * 18 + 4
            _columnCount = (49 / _rowCount) - 0.5

        ElseIf _textLength > 47 And _textLength <= 62 Then
            _rowCount = Rnd() * 30 + 5
            _columnCount = (64 / _rowCount) - 0.5
        End If

        ' The table character at index _textLength records the message length for Decoding.
        text = table(_textLength) & text

        ' Padding brings the total to (_columnCount + 1) * _rowCount; with 5 characters, 4 rows
        ' and 7 columns that is 6 + 22 = 28.
        text = text & Mid(fill, 1, ((_columnCount + 1) * _rowCount) - 1 - _textLength)
        ReDim shaker(_rowCount - 1, _columnCount)
        For _row = 0 To _rowCount - 1
            For _column = 0 To _columnCount
                shaker(_row, _column) = Mid(text, (_column * _rowCount) + 1 + _row, 1)
            Next
        Next
        text = ""
        For _row = 0 To _rowCount - 1
            For _column = 0 To _columnCount
                text = text & shaker(_row, _column)
            Next
        Next
        ' The leading character's table index tells Decoding the row count.
        Return table(_rowCount) & text
    End Function
    Function Decoding(ByVal text As String) As String
        If text = "" Then Return "exception 0-len"

        _rowCount = Array.IndexOf(table, Mid(text, 1, 1))
        ' IndexOf gives -1 for unknown characters, and index 0 would make a zero row count.
        If _rowCount < 1 Then Return "exception wcode"
        text = Mid(text, 2)
        ' For example, 28 characters over 4 rows gives 7 columns.
        _columnCount = Len(text) / _rowCount
        ReDim shaker(_rowCount - 1, _columnCount - 1)
        For _row = 0 To _rowCount - 1
            For _column = 0 To _columnCount - 1
                ' Reads the text row by row, the order Coding wrote it out, so the column-wise
                ' read below restores the padded message.
                shaker(_row, _column) = Mid(text, (_row * _columnCount) + 1 + _column, 1)
            Next
        Next
        text = ""
        For _column = 0 To _columnCount - 1
            For _row = 0 To _rowCount - 1
                text = text & shaker(_row, _column)
            Next
        Next
        Try
            _textLength = Array.IndexOf(table, Mid(text, 1, 1))
            ' Only the marked length is kept, which drops the random padding before the shift is
            ' undone.
            shiftedText = Mid(text, 2, _textLength)
            text = ""
            For Each _currentChar In shiftedText
                text = text & Chr(Asc(_currentChar) + 1)
            Next
            Return text
        Catch
            Return "exception wcode"
        End Try
    End Function


End Class
