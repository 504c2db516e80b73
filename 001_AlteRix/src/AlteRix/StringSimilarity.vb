' Measures how alike two strings are using an edit distance that counts insertions, deletions,
' substitutions and swaps of adjacent characters. IsSimilar turns the distance into a score from 0
' to 1 by dividing it by the longer length, then compares that score with a threshold. FindSimilar
' keeps the candidates that pass this test.
Imports System.Collections.Generic
Imports System.Linq

Namespace AlteRix
Public Class StringSimilarity

#Region " Initialization "

    Sub New()

    End Sub

#End Region

#Region " Public Methods "

    Public Shared Function DamerauLevenshteinDistance(source As String, target As String) As Integer
        ' The table is (m+1) by (n+1). Cell (i, j) holds the distance between the first i
        ' characters of source and the first j characters of target. A Nothing argument throws
        ' here.
        Dim distances(source.Length, target.Length) As Integer
        Dim i, j, cost As Integer
        Dim sourceChars As Char() = source.ToCharArray
        Dim targetChars As Char() = target.ToCharArray

        For i = 0 To sourceChars.Length
            distances(i, 0) = i
        Next

        For j = 0 To targetChars.Length
            distances(0, j) = j
        Next

        For i = 1 To sourceChars.Length
            For j = 1 To targetChars.Length
                If sourceChars(i - 1) = targetChars(j - 1) Then
                    cost = 0
                Else
                    cost = 1
                End If

                distances(i, j) = Math.Min(distances(i - 1, j) + 1, Math.Min(distances(i, j - 1) + 1, distances(i - 1, j - 1) + cost))

                ' This handles a swap of adjacent characters. For "ab" against "ba", cell (2,2)
                ' takes distances(0,0)+1 = 1, where substitutions alone would give 2.
                If i > 1 AndAlso j > 1 AndAlso sourceChars(i - 1) = targetChars(j - 2) AndAlso sourceChars(i - 2) = targetChars(j - 1) Then
                    ' The check only looks two cells back, so a swapped pair is not edited again;
                    ' this is the optimal string alignment form of the distance.
                    distances(i, j) = Math.Min(distances(i, j), distances(i - 2, j - 2) + cost)
                End If
            Next
        Next

        Return distances(sourceChars.Length, targetChars.Length)
    End Function

    Public Shared Function FindSimilar(text As String, candidates As List(Of String),
                                       threshold As Double) As List(Of String)
        Return candidates.Where(Function(candidate) IsSimilar(text, candidate, threshold)).ToList
    End Function

    Public Shared Function IsSimilar(first As String, second As String, Optional threshold As Double = 0.6) As Boolean
        Try
            ' Empty strings are never considered similar, which also avoids dividing by a zero
            ' maxLength.
            If String.IsNullOrEmpty(first) OrElse String.IsNullOrEmpty(second) Then Return False

            Dim distance = DamerauLevenshteinDistance(first, second)
            Dim maxLength = Math.Max(first.Length, second.Length)

            ' For example, "kitten" and "sitting" have distance 3 and maxLength 7, giving 1 - 3/7
            ' ≈ 0.571. That is below the default 0.6, so the result is False.
            Return (1.0 - CDbl(distance) / CDbl(maxLength)) >= threshold
        Catch ex As Exception
            ' Any error is reported to the shared handler, and the method then returns False.
            ErrorHandling.ExceptionHandler.Handle(ex)
        End Try

        Return False
    End Function

#End Region

End Class
End Namespace
