' Reads and writes the tables as text blocks, one per order in sequence: a header line, one line
' per entry, then a blank line. LoadData rebuilds the dictionary array from this layout, which
' SaveData produces, both using the system default encoding.
Imports System.IO
Imports System.Text

Public Class SibyLetterFile
  ''' <summary>
  ''' Lecture des fichiers en les stockants dans des dictionnaires (listes)
  ''' </summary>
  Public Shared Function LoadData(ByVal fileName As String) As Dictionary(Of String, String)()
    Dim result() As Dictionary(Of String, String) = Nothing
    Dim sr As StreamReader = New StreamReader(fileName, Encoding.Default)
    Dim line As String
    Dim order As Integer = 1

    Try
      Do
        line = sr.ReadLine()
        If (line Is Nothing) Then Exit Do
        ' The header text is never parsed; order comes only from block position, and a file with
        ' no lines returns Nothing.
        ReDim Preserve result(order - 1)
        Dim dic As Dictionary(Of String, String) = New Dictionary(Of String, String)()
        result(order - 1) = dic
        Do
          line = sr.ReadLine()
          If (line Is Nothing) Then Exit Do
          If (line.Length = 0) Then Exit Do
          ' The key is the first order - 1 characters and the value starts after the separator at
          ' position order - 1; a repeated key makes Add throw.
          dic.Add(line.Substring(0, order - 1), line.Substring(order))
        Loop
        order += 1
      Loop
    Finally
      sr.Close()
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Enregistrement des fichiers avec les dictionnaires (listes)
  ''' </summary>
  Public Shared Sub SaveData(ByVal fileName As String, ByVal dics() As Dictionary(Of String, String))
    Dim sw As StreamWriter = New StreamWriter(fileName, False, Encoding.Default)
    For i As Integer = 1 To dics.Length
      sw.WriteLine("[" & CStr(i) & "]")
      For Each kvp As KeyValuePair(Of String, String) In dics(i - 1)
        sw.WriteLine(kvp.Key & "=" & kvp.Value)
      Next
      sw.WriteLine()
    Next
    sw.Close()
  End Sub

End Class
