' Builds every ordering of the space-separated words of a string and collects them in
' OutputStrings. The constructor splits the input, and CalcPermutation recursively records, for
' each word index, the depth at which that word was placed. At full depth, OutputPermutation turns
' those depths back into a word order. For "a b", starting from CalcPermutation(0) at ElementLevel
' -1 gives "a b" and then "b a". Each recursion level restores ElementLevel and resets its slot to
' 0, so a second call appends a further full set to the same list.
Namespace Model.SearchHelperClasses
  Friend Class StringPermutation
    ''' <summary>
    ''' This is the recursion depth. Starting at -1 makes the first call store depth 0, which counts
    ''' as unused, so the root call claims no word.
    ''' </summary>
    Private ElementLevel As Integer = -1
    Private NumberOfElements As Integer
    ''' <summary>
    ''' For each word index, this holds the depth at which the word was placed, with 0 meaning not
    ''' yet placed.
    ''' </summary>
    Private PermutationValue(-1) As Integer
    Dim m_permutationCount As Integer = 0

    Dim m_inputSet() As String

    Private _OutputStrings As List(Of String)

    Private Property InputSet() As String()
      Set(ByVal value() As String)
        m_inputSet = value
      End Set
      Get
        Return m_inputSet
      End Get
    End Property

    Private Property PermutationCount() As Integer
      Set(ByVal value As Integer)
        m_permutationCount = value
      End Set
      Get
        Return m_permutationCount
      End Get
    End Property


    Public Property OutputStrings() As List(Of String)
      Get
        If _OutputStrings Is Nothing Then _OutputStrings = New List(Of String)
        Return _OutputStrings
      End Get
      Set(ByVal value As List(Of String))
        _OutputStrings = value
      End Set
    End Property

    Public Sub New(ByVal inputString As String)
      InputSet = MakeWordsArray(inputString)
    End Sub


    Private Function MakeWordsArray(ByVal InputString As String) As String()
      Dim tmpInputSet() As String = InputString.Split(" ".ToCharArray)
      ' The depth array is sized to the word count. Repeated or edge spaces produce empty words,
      ' and each empty word is permuted like any other.
      Array.Resize(PermutationValue, tmpInputSet.Length)
      NumberOfElements = tmpInputSet.Length
      Return tmpInputSet
    End Function

    Public Sub CalcPermutation(ByVal k As Integer)
      Dim j As Integer
      ElementLevel += 1
      ' This records the current depth for slot k.
      PermutationValue.SetValue(ElementLevel, k)

      'Done with permutation 
      If ElementLevel = NumberOfElements Then
        OutputPermutation(PermutationValue)
      Else
        'Go deeper 
        For j = 0 To NumberOfElements - 1
          ' Only words whose slot is still 0 may be placed next, which keeps each word at most
          ' once per ordering.
          If PermutationValue(j) = 0 Then
            CalcPermutation(j)
          End If
        Next j
      End If

      ElementLevel -= 1
      ' Resetting the slot lets word k be placed again on other branches.
      PermutationValue.SetValue(0, k)
    End Sub

    Private Sub OutputPermutation(ByVal value() As Integer)
      Dim tmpNewString As String
      tmpNewString = ""
      For Each tmpIntIndex As Integer In value
        ' A word placed at depth d goes to output position d-1. For example, depths [2,1] give
        ' words 1 then 0, so "b a".
        tmpNewString += m_inputSet(tmpIntIndex - 1) & " "
      Next

      OutputStrings.Add(tmpNewString.Trim)
      PermutationCount += 1
    End Sub
  End Class
End Namespace
