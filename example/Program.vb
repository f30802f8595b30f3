''' <summary>
''' Checks for a verb, encode or decode, plus one text, then prints that ShuffleCipher call's result
''' to standard output.
''' </summary>
Module Program
    'dotnet run --project example -- encode "message" | decode "code"
    Function Main(args As String()) As Integer
        If args.Length <> 2 OrElse (args(0) <> "encode" And args(0) <> "decode") Then
            Console.Error.WriteLine("usage: example encode MESSAGE | decode CODE")
            ' Bad arguments exit with 2.
            Return 2
        End If
        Dim cipher As New ShuffleCipher()
        Console.WriteLine(If(args(0) = "encode", cipher.Coding(args(1)), cipher.Decoding(args(1))))
        Return 0
    End Function
End Module
