' Holds one sequence with its surrounding text and position fields, and rewrites Sequence in
' place. CollapseToNACGT keeps U, so calling ReplaceUtoT after it leaves only N, A, C, G and T.
Namespace SequenceViewer
Class Class_Sequence

    Public Sequence As String
    Public Junk_Before As String
    Public Junk_After As String

    Public start As Long
    Public length As Long

    Public LineNumber As Long

    Sub ReplaceUtoT()

        ' The Char overloads keep case, so u becomes t and U becomes T.
        Sequence = Sequence.Replace("u"c, "t"c)
        Sequence = Sequence.Replace("U"c, "T"c)

    End Sub

    Sub CollapseToNACGT()

        Dim AllowedLetters As ArrayList
        Dim ReturnString As String
        Dim SequenceLength As Integer
        Dim NextChar As String

        AllowedLetters = New ArrayList
        AllowedLetters.Clear()
        AllowedLetters.Add("a")
        AllowedLetters.Add("A")
        AllowedLetters.Add("c")
        AllowedLetters.Add("C")
        AllowedLetters.Add("g")
        AllowedLetters.Add("G")
        AllowedLetters.Add("t")
        AllowedLetters.Add("T")
        AllowedLetters.Add("u")
        AllowedLetters.Add("U")

        ReturnString = ""
        SequenceLength = Sequence.Length

        ' Kept letters keep their case and every other character becomes one uppercase N, so
        ' length is kept: "acxU-" becomes "acNUN".
        For i = 1 To SequenceLength

            NextChar = Sequence.Substring(i - 1, 1)
            If AllowedLetters.Contains(NextChar) = True Then
                ReturnString = ReturnString & NextChar
            Else
                ReturnString = ReturnString & "N"
            End If

        Next

        Sequence = ReturnString

    End Sub

End Class
End Namespace
