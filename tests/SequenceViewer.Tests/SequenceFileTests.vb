''' <summary>File > Open and the rules of CSequences.OpenSequenceFile.</summary>
Public Class SequenceFileTests

    <Fact>
    Public Sub OpenFillsTheInputTab()
        ' Rows show the ID padded with spaces to the longest ID (Gorilla, 7 letters), then a tab
        ' and the bases. Human's lower-case, space-split text appears as 15 upper-case bases.
        Using form = Opened(ThreeSequences)
            Dim lines = Viewer.Lines(form, "rtbInput")
            Assert.Contains("NSequences: 3", lines)
            Assert.Contains("Human  " & vbTab & "ATGAGAATATGACCC", lines)
            Assert.Contains("Gorilla" & vbTab & "ATG-GAATTTGACCG", lines)
        End Using
    End Sub

    <Fact>
    Public Sub CancelDropsTheLoadedFile()
        Using form = Opened(ThreeSequences)
            ' Cancelling the Open dialog leaves no file loaded. The next display command then
            ' raises exactly one message box with this text.
            Click(form, "OpenToolStripMenuItem1", Pressed("Cancel"))
            Dim messages = Click(form, "ShowAllBasePairsToolStripMenuItem")
            Assert.Equal({"You need to open a sequence file first."}, messages)
        End Using
    End Sub

    <Fact>
    Public Sub ReadsIdsBasesNotesAndLabels()
        Dim sequences As New CSequences
        ' The ID stops before " <Homo sapiens>". Nbp counts 15 bases once the space in each line
        ' is dropped. Sequences(row, site) is zero-based, so (2, 3) is Gorilla's fourth base, the
        ' gap. The note loses the spaces after NOTE and gains a CRLF.
        Assert.True(sequences.OpenSequenceFile(SequenceFile(ThreeSequences)))
        Assert.Equal({"Human", "Chimp", "Gorilla"}, sequences.SequenceIDs)
        Assert.Equal(15, sequences.Nbp)
        Assert.Equal("A"c, sequences.Sequences(0, 0))
        Assert.Equal("-"c, sequences.Sequences(2, 3))
        Assert.Equal("Three short sequences" & vbCrLf, sequences.Notes)
        ' LABEL 4 "ATG" puts A, T and G at sites 4–6, which are indices 3–5. Unlabelled sites hold
        ' a single space.
        Assert.Equal({" ", " ", " ", "A", "T", "G", " "}, sequences.Label.Take(7))
    End Sub

    ' The ID lines start with a space and a tab; the text after them is read as usual.
    <Fact>
    Public Sub ReadsIdLinesThatStartWithBlanks()
        Dim sequences As New CSequences
        Dim file = SequenceFile("NOTE indented" & vbLf & "GENETIC_CODE NONE" & vbLf & " #a" & vbLf & "ACGT" & vbLf & vbTab & "#b" & vbLf & "ACGA" & vbLf)
        ' The read runs on a worker task with a ten-second wait, so an open that never returns
        ' fails the test instead of stalling the run.
        Dim opening = Task.Run(Function() sequences.OpenSequenceFile(file))
        Assert.True(opening.Wait(10000) AndAlso opening.Result)
        Assert.Equal({"a", "b"}, sequences.SequenceIDs)
        Assert.Equal("indented" & vbCrLf, sequences.Notes)
        Assert.Equal(CSequences.GeneticCodes.NONE, sequences.GeneticCode)
    End Sub

    ''' <summary>
    ''' Cases, in order: bases with no '#' ID line; an ID with no bases; an N in the first sequence;
    ''' a '.' in the second; a middle sequence one base short; and a first sequence shorter than the
    ''' second.
    ''' </summary>
    <Theory>
    <InlineData("ACGT" & vbLf, "There does not seem to be any DNA sequences")>
    <InlineData("#only" & vbLf, "There does not seem to be any data")>
    <InlineData("#a" & vbLf & "ACNT" & vbLf & "#b" & vbLf & "ACGT" & vbLf, "There was a problem reading the first DNA sequence")>
    <InlineData("#a" & vbLf & "ACGT" & vbLf & "#b" & vbLf & "AC.T" & vbLf, "There was a problem reading DNA sequence #2")>
    <InlineData("#a" & vbLf & "ACGT" & vbLf & "#b" & vbLf & "ACG" & vbLf & "#c" & vbLf & "ACGT" & vbLf, "seems to have fewer base pairs")>
    <InlineData("#a" & vbLf & "ACG" & vbLf & "#b" & vbLf & "ACGT" & vbLf, "seems to be longer")>
    Public Sub RefusesAFileWithAMessage(text As String, message As String)
        ' opened starts True, so the False assertion shows that OpenSequenceFile itself returned
        ' False. Single requires that exactly one message box was raised.
        Dim opened As Boolean = True
        Dim messages = Answering(Sub() opened = New CSequences().OpenSequenceFile(SequenceFile(text)))
        Assert.False(opened)
        Assert.Contains(message, messages.Single())
    End Sub
End Class
