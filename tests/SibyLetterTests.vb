Public Class SibyLetterTests
  ' Three tables in the layout SaveData writes: order 1 keyed by "", order 2 by one character,
  ' order 3 by two.
  Private Const Table As String =
    "[1]" & vbLf & "=eta" & vbLf & vbLf &
    "[2]" & vbLf & "_=sw" & vbLf & "h=eo" & vbLf & vbLf &
    "[3]" & vbLf & "__=ti" & vbLf & "_t=h" & vbLf & "th=ei" & vbLf & vbLf

  Private Shared Function WriteTable(ByVal text As String) As String
    Dim fileName As String = Path.GetTempFileName()
    File.WriteAllText(fileName, text)
    Return fileName
  End Function

  <Fact>
  Public Sub OpenCountsTheTables()
    Assert.Equal(3, New SibyLetter(WriteTable(Table)).MaxOrder)
  End Sub

  <Fact>
  Public Sub GetDataLooksUpAContext()
    Dim sibyl As New SibyLetter(WriteTable(Table))
    Assert.Equal("ei", sibyl.GetData(3, "th"))
    Assert.Equal("eta", sibyl.GetData(1, ""))
    Assert.Equal("", sibyl.GetData(2, "q"))
  End Sub

  <Fact>
  Public Sub GetDataRejectsABadOrderOrContextLength()
    Dim sibyl As New SibyLetter(WriteTable(Table))
    Assert.Throws(Of ArgumentOutOfRangeException)(Function() sibyl.GetData(0, ""))
    Assert.Throws(Of ArgumentOutOfRangeException)(Function() sibyl.GetData(4, "abc"))
    Assert.Throws(Of ArgumentException)(Function() sibyl.GetData(2, "ab"))
  End Sub

  <Fact>
  Public Sub PredictListsLongestContextFirst()
    ' "th" gives "ei", then "h" adds "o", then "" adds "t" and "a".
    Assert.Equal("eiota", New SibyLetter(WriteTable(Table)).Predict("th"))
  End Sub

  <Fact>
  Public Sub PredictShapesTheText()
    Dim sibyl As New SibyLetter(WriteTable(Table))
    ' Lowered and cut to the last two characters.
    Assert.Equal("eiota", sibyl.Predict("WiTH"))
    ' Padded with the boundary: "t" is looked up as "_t".
    Assert.Equal("heta", sibyl.Predict("t"))
    ' The non-letter blanks itself and the letter before it: "x." is looked up as "__".
    Assert.Equal("tiswea", sibyl.Predict("x."))
  End Sub

  <Fact>
  Public Sub PredictKeepsOnlyTargetLetters()
    Dim sibyl As New SibyLetter(WriteTable(Table))
    Assert.Equal("eoa", sibyl.Predict("th", "aoe"))
    Assert.Equal("eiota", sibyl.Predict("th", Nothing))
  End Sub

  <Fact>
  Public Sub SaveWritesTheFileItOpened()
    Dim saved As String = Path.GetTempFileName()
    Call New SibyLetter(WriteTable(Table)).Save(saved)
    Assert.Equal(Table, File.ReadAllText(saved))
    Assert.Equal("eiota", New SibyLetter(saved).Predict("th"))
  End Sub

  <Fact>
  Public Sub LoadRejectsADuplicateOrShortLine()
    Assert.Throws(Of ArgumentException)(Function() New SibyLetter(WriteTable("[1]" & vbLf & "=a" & vbLf & "=b")))
    Assert.Throws(Of ArgumentOutOfRangeException)(Function() New SibyLetter(WriteTable("[1]" & vbLf & "=a" & vbLf & vbLf & "[2]" & vbLf & "h")))
  End Sub
End Class
