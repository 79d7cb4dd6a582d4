''' <summary>Class_Sequence_List: records read from text, and saved as FASTA.</summary>
Public Class SequenceListTests

    <Fact>
    Public Sub KeepsEveryRecordOfEachText()
        ' Records are numbered from 1 in AllLists. The second call's record becomes the current
        ' one while the first text's two records stay. The second text uses bare LF line endings.
        Dim list As New Class_Sequence_List
        list.GetSequencesFromText(">first" & vbCrLf & "ACGT" & vbCrLf & ">second" & vbCrLf & "GG" & vbCrLf)
        list.GetSequencesFromText(">third" & vbLf & "TT" & vbLf)
        Assert.Equal({">first", "ACGT"}, list.AllLists(1).Cast(Of String)())
        Assert.Equal({">second", "GG"}, list.AllLists(2).Cast(Of String)())
        ' The title list holds the title without its '>', while the record itself keeps it.
        Assert.Equal({"third"}, list.currentTitleList.Cast(Of String)())
        Assert.Equal({">third", "TT"}, list.currentList.Cast(Of String)())
    End Sub

    ' 70 bases are written as lines of 60 and 10.
    <Fact>
    Public Sub SavesFastaAndKeepsTheSequencesAndThePosition()
        ' The list supplies the title ">a" and the ArrayList supplies one group holding one
        ' sequence, whose bases are written under that title. The file from SequenceFile("")
        ' starts empty.
        Dim list As New Class_Sequence_List
        list.GetSequencesFromText(">a" & vbCrLf & "ACGT" & vbCrLf)
        Dim bases = New String("A"c, 60) & New String("C"c, 10)
        Dim sequence As New Class_Sequence With {.Sequence = bases}
        Dim file = SequenceFile("")
        list.SaveSequencesAsFASTA(file, New ArrayList From {New Class_Sequence() {sequence}})
        Assert.Equal(">a" & vbCrLf & bases.Substring(0, 60) & vbCrLf & bases.Substring(60) & vbCrLf, System.IO.File.ReadAllText(file))
        ' Saving must not alter the sequence's bases or move the current record from index 0.
        Assert.Equal(bases, sequence.Sequence)
        Assert.Equal(0, list.currentListIndex)
    End Sub
End Class
