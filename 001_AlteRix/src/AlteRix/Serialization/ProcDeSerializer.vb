' Provides fuzzy string matching based on an edit distance that counts insertions, deletions,
' substitutions and swaps of adjacent characters. AreSimilar turns that distance into a similarity
' ratio and compares it with a threshold, and Search uses it to filter a list. Any error inside
' AreSimilar is passed to the handler and yields False.
Namespace AlteRix.Serialization
Public Class ProcDeSerializer
    Public Sub New()
        Consumers.RequestSingletonConsumer.SetPublisher()
    End Sub

    ''' <summary>
    ''' Cell (i,j) holds the distance between the first i characters of src and the first j
    ''' characters of dest. Row 0 and column 0 hold the cost of inserting or deleting every
    ''' character.
    ''' </summary>
    Public Shared Function LevenshteinDistance(src As String, dest As String) As Integer
        Dim matrix As Integer(,) = New Integer(src.Length, dest.Length) {}
        Dim i As Integer, j As Integer, cost As Integer
        Dim chArray1 As Char() = src.ToCharArray()
        Dim chArray2 As Char() = dest.ToCharArray()
        For i = 0 To chArray1.Length
            matrix(i, 0) = i
        Next
        For j = 0 To chArray2.Length
            matrix(0, j) = j
        Next
        For i = 1 To chArray1.Length
            For j = 1 To chArray2.Length
                If chArray1(i - 1) = chArray2(j - 1) Then
                    cost = 0
                Else
                    cost = 1
                End If
                matrix(i, j) = Math.Min(matrix(i - 1, j) + 1,
                               Math.Min(matrix(i, j - 1) + 1,
                                        matrix(i - 1, j - 1) + cost))
                ' Swapping two adjacent characters costs one; for example, "ab" against "ba" gives
                ' 1 instead of 2.
                If (((i > 1) AndAlso (j > 1)) AndAlso (chArray1(i - 1) = chArray2(j - 2))) AndAlso (chArray1(i - 2) = chArray2(j - 1)) Then
                    matrix(i, j) = Math.Min(matrix(i, j), matrix(i - 2, j - 2) + cost)
                End If
            Next
        Next
        Return matrix(src.Length, dest.Length)
    End Function

    Public Shared Function Search(word As String, wordList As List(Of String), fuzzyness As Double) As List(Of String)
        Return wordList.Where(Function(s) AreSimilar(word, s, fuzzyness)).ToList
    End Function

    Public Shared Function AreSimilar(source As String, target As String, Optional fuzzyness As Double = 0.6) As Boolean
        Try
            ' Null or empty strings are never similar, not even to each other.
            If String.IsNullOrEmpty(source) OrElse String.IsNullOrEmpty(target) Then
                Return False
            End If

            Dim distance As Integer = LevenshteinDistance(source, target)
            Dim maxLen As Integer = Math.Max(source.Length, target.Length)
            ' Similarity is 1 minus the distance over the longer length; "kitten" against
            ' "sitting" has distance 3 and length 7, giving about 0.57, which is below the default
            ' 0.6.
            Return (1 - CDbl(distance) / maxLen) >= fuzzyness
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        Return False
    End Function
End Class
End Namespace
