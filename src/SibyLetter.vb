''' <summary>
''' Predicts likely next letters from per-order dictionaries loaded from a file, where the
''' dictionary at index n maps n-character contexts to strings of candidate letters. The constructor
''' sets MaxOrder to the dictionary count. Predict normalizes the typed context, then merges
''' candidates from the longest context down to the shortest. Save writes the tables back through
''' SibyLetterFile.
''' </summary>
Public Class SibyLetter
  ''' <summary>
  ''' Création de la fonction ''SibylLetter'' qui prend en paramètre une chaine de charactères
  ''' Déclaration d'un tableau de dictionnaires de charactères
  ''' </summary>
  Public Sub New(ByVal fileName As String)
    m_dictionaries = SibyLetterFile.LoadData(fileName)
    m_maxOrder = m_dictionaries.Length
  End Sub
  ''' <summary>
  ''' Obtention d'un entier qui est renvoyé à la fonction ''MaxOrder''
  ''' </summary>
  Public ReadOnly Property MaxOrder() As Integer
    Get
      Return m_maxOrder
    End Get
  End Property

  Public Function GetData(ByVal order As Integer, ByVal context As String) As String
    If (order < 1 OrElse order > m_maxOrder) Then
      Throw New ArgumentOutOfRangeException("order")
    End If
    If (context Is Nothing) Then Throw New ArgumentNullException("context")
    ' Keys for a given order are exactly order - 1 characters long, so no other length could
    ' match.
    If (context.Length <> order - 1) Then Throw New ArgumentException("Invalid context length.", "context")
    Dim data As String
    Dim dic As Dictionary(Of String, String)
    dic = m_dictionaries(order - 1)
    If (dic.ContainsKey(context)) Then
      data = dic(context)
    Else
      data = ""
    End If
    Return data
  End Function

  Public Function Predict(ByVal context As String) As String
    If (context Is Nothing) Then
      Throw New ArgumentNullException("contextChars")
    End If
    Const VALID_LETTERS As String = Alphabet
    Const BOUND_CHAR As Char = BoundChar
    Dim topOrder As Integer = m_maxOrder
    context = context.ToLower()
    ' The context is forced to MaxOrder - 1 characters: shorter input is left-padded with spaces,
    ' which later become BoundChar, and longer input keeps only its last characters.
    Dim actualDepth As Integer = m_maxOrder - 1
    If (context.Length < actualDepth) Then
      context = context.PadLeft(actualDepth)
    ElseIf (context.Length > actualDepth) Then
      context = context.Substring(context.Length - actualDepth)
    End If
    Dim contextChars() As Char = context.ToCharArray()
    Dim invalidPos As Integer = -1
    For i As Integer = 0 To m_maxOrder - 2
      If (VALID_LETTERS.IndexOf(contextChars(i)) < 0) Then
        contextChars(i) = " "c
        invalidPos = i
      End If
    Next
    ' Everything before the last non-letter is blanked too, so only letters after it count; with
    ' MaxOrder 4, "ab c" trims to "b c", the space at 1 blanks position 0, giving "__c".
    For i As Integer = 0 To invalidPos - 1
      contextChars(i) = " "c
    Next
    For i As Integer = 0 To contextChars.Length - 1
      If (contextChars(i) = " "c) Then contextChars(i) = BOUND_CHAR
    Next
    context = New String(contextChars)
    Dim forecast As String = ""
    Dim j, k As Integer
    ' The substring keeps the last i characters, matching the key length of dictionary i, and each
    ' letter is appended only on first sight, so longer-context candidates rank first.
    For i As Integer = topOrder - 1 To 0 Step -1
      Dim ctx As String = context.Substring(m_maxOrder - i - 1)
      Dim dic As Dictionary(Of String, String) = m_dictionaries(i)
      If (dic.ContainsKey(ctx)) Then
        Dim predictionData As String = dic(ctx)
        For j = 0 To predictionData.Length - 1
          k = forecast.IndexOf(predictionData(j))
          If (k < 0) Then
            forecast &= CStr(predictionData(j))
          End If
        Next
      End If
    Next
    Return forecast
  End Function

  Public Function Predict(ByVal context As String, ByVal targetLetters As String) As String
    Dim s As String = Predict(context)
    If (Not (targetLetters Is Nothing)) Then
      ' Going backward means a removal never shifts positions still to check; a null filter keeps
      ' the whole forecast.
      For i As Integer = s.Length - 1 To 0 Step -1
        If (targetLetters.IndexOf(s(i)) < 0) Then s = s.Substring(0, i) & s.Substring(i + 1)
      Next
    End If
    Return s
  End Function
  Public Sub Save(ByVal fileName As String)
    SibyLetterFile.SaveData(fileName, m_dictionaries)
  End Sub

  Public Const Alphabet As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZƒŠŒ™šœŸªºàáâãäåæçèéêëìíîïðñòóôõöøùúûüýþÿÀÁÂÃÄÅÆÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖØÙÚÛÜÝÞß"
  Public Const BoundChar As Char = "_"c
  Private m_maxOrder As Integer
  Private m_dictionaries() As Dictionary(Of String, String)
End Class
