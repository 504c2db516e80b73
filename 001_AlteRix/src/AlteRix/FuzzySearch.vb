' Scores how alike two strings are by an edit distance that counts insertions, deletions,
' substitutions and swaps of adjacent characters, then divides it by the longer length to get a
' similarity from 0 to 1. AreSimilar compares that score with a threshold, and Search keeps the
' list entries that pass.
Imports ErrorHandling

Namespace AlteRix
Public Class FuzzySearch
    Public Shared Function LevenshteinDistance(src As String, dest As String) As Integer
        ' d(i, j) is the distance between the first i chars of src and the first j of dest; row
        ' and column 0 stand for the empty prefix.
        Dim d(src.Length, dest.Length) As Integer
        Dim i As Integer, j As Integer, cost As Integer
        Dim chars1() As Char = src.ToCharArray()
        Dim chars2() As Char = dest.ToCharArray()

        For i = 0 To chars1.Length
            d(i, 0) = i
        Next

        For j = 0 To chars2.Length
            d(0, j) = j
        Next

        For i = 1 To chars1.Length
            For j = 1 To chars2.Length

                If chars1(i - 1) = chars2(j - 1) Then
                    cost = 0
                Else
                    cost = 1
                End If

                d(i, j) = Math.Min(d(i - 1, j) + 1, ' deletion
                                   Math.Min(d(i, j - 1) + 1, ' insertion
                                            d(i - 1, j - 1) + cost))

                ' Adjacent swap: "ab" to "ba" costs 1 through d(0, 0) + 1 rather than 2
                ' substitutions.
                If i > 1 AndAlso j > 1 AndAlso chars1(i - 1) = chars2(j - 2) AndAlso chars1(i - 2) = chars2(j - 1) Then
                    d(i, j) = Math.Min(d(i, j), d(i - 2, j - 2) + cost)
                End If

            Next
        Next

        Return d(chars1.Length, chars2.Length)
    End Function

    Public Shared Function Search(word As String, wordList As List(Of String), fuzzyness As Double) As List(Of String)
        Return wordList.Where(Function(s) AreSimilar(word, s, fuzzyness)).ToList()
    End Function

    Public Shared Function AreSimilar(source As String, target As String, Optional fuzzyness As Double = 0.6) As Boolean
        Try
            ' Empty or null input never matches, which also keeps length above zero for the
            ' division.
            If String.IsNullOrEmpty(source) OrElse String.IsNullOrEmpty(target) Then
                Return False
            End If

            Dim distance As Integer = LevenshteinDistance(source, target)
            Dim length As Integer = Math.Max(source.Length, target.Length)
            ' "kitten" vs "sitting": distance 3, length 7, similarity 1 - 3/7 ≈ 0.57, below the
            ' 0.6 default.
            Dim similarity As Double = 1.0 - (CDbl(distance) / CDbl(length))

            Return similarity >= fuzzyness
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return False
    End Function
End Class
End Namespace
