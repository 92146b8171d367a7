' Prints the translation of TEXT from FROM to TO: dotnet run --project examples -- TEXT FROM TO
Module Program
    Sub Main(args As String())
        Console.WriteLine(New xlate.Translator().Xlate(args(0), args(1), args(2)))
    End Sub
End Module
