Namespace SequenceViewer
Class Class_Sequence

    Public Sequence As String
    Public Junk_Before As String
    Public Junk_After As String

    Public start As Long
    Public length As Long

    Public LineNumber As Long

    ''' <summary>
    ''' Case is kept: "u" becomes "t" and "U" becomes "T".
    ''' </summary>
    Sub ReplaceUtoT()

        Sequence = Sequence.Replace("u"c, "t"c)
        Sequence = Sequence.Replace("U"c, "T"c)

    End Sub

    ''' <summary>
    ''' Any character other than a, c, g, t or u in either case becomes an uppercase "N". Kept
    ''' letters keep their case, and u stays u rather than becoming t.
    ''' </summary>
    Sub CollapseToNACGT()

        Dim A As ArrayList
        Dim ReturnString As String
        Dim NextCharNumber As Integer
        Dim NextChar As String

        A = New ArrayList
        A.Clear()
        A.Add("a")
        A.Add("A")
        A.Add("c")
        A.Add("C")
        A.Add("g")
        A.Add("G")
        A.Add("t")
        A.Add("T")
        A.Add("u")
        A.Add("U")

        ReturnString = ""
        NextCharNumber = Sequence.Length

        For i = 1 To NextCharNumber

            NextChar = Sequence.Substring(i - 1, 1)
            If A.Contains(NextChar) = True Then
                ReturnString = ReturnString & NextChar
            Else
                ReturnString = ReturnString & "N"
            End If

        Next

        Sequence = ReturnString

    End Sub

End Class
End Namespace
