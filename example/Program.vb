' Opens the table file named by the first argument and forecasts the next letters of each
' further argument.
Module Program
  Sub Main(ByVal args() As String)
    Dim sibyl As New SibyLetter(args(0))
    Console.WriteLine("MaxOrder: " & sibyl.MaxOrder)
    For i As Integer = 1 To args.Length - 1
      Console.WriteLine(args(i) & " -> " & sibyl.Predict(args(i)))
    Next
  End Sub
End Module
