''' <summary>Copying, and the Display menu's ways of showing the sequences.</summary>
Public Class DisplayTests

    <Fact>
    Public Sub CopiesTheSelectedText()
        ' The input box is made the form's active control before the selection is set, and then
        ' the Copy menu item is clicked; the opened file's report on the Input tab starts with the
        ' five characters "File:", so exactly those land on the clipboard.
        Using form = Opened(ThreeSequences)
            Dim input = Box(form, "rtbInput")
            form.ActiveControl = input
            input.Select(0, 5)
            Click(form, "CopyToolStripMenuItem")
            Assert.Equal("File:", Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub ShowsDotsWhereABaseEqualsTheFirstSequence()
        Using form = Opened(ThreeSequences)
            ' Each base that matches Human, the first sequence, becomes a dot. Tracing Gorilla
            ' against ATGAGAATATGACCC: site 4 is a gap and shows '-', site 9 is T where Human has
            ' A, site 15 is G where Human has C, and all others are dots.
            Click(form, "ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem")
            Dim lines = Viewer.Lines(form, "rtbInput")
            Assert.Contains("Human  " & vbTab & "ATGAGAATATGACCC", lines)
            Assert.Contains("Gorilla" & vbTab & "...-....T.....G", lines)
            ' The dot mode stays on after switching to amino acids. Chimp's TGG (Trp) stands where
            ' Human has the stop TGA (***), so only those three letters show, and each matching
            ' three-letter residue becomes three dots.
            Click(form, "ShowAminoAcidSequenceToolStripMenuItem")
            Assert.Contains("Chimp  " & vbTab & ".........Trp...", Viewer.Lines(form, "rtbInput"))
        End Using
    End Sub

    <Fact>
    Public Sub HiddenFirstSequenceMakesTheNextOneTheReference()
        ' Called directly on CSequences; the boolean array marks which rows are shown, here all
        ' but Human.
        Dim sequences As New CSequences
        sequences.OpenSequenceFile(SequenceFile(ThreeSequences))
        Dim lines = Viewer.Lines(sequences.SequencesToStringInterleaved(120, False, {False, True, True}))
        Assert.Contains("Chimp  " & vbTab & "ATGAGGATATGGCCC", lines)
        ' Chimp is now the reference, so Gorilla is compared with ATGAGGATATGGCCC. That gives a
        ' gap at site 4 and its own bases at sites 6 (A), 9 (T), 12 (A) and 15 (G).
        Assert.Contains("Gorilla" & vbTab & "...-.A..T..A..G", lines)
        Assert.DoesNotContain(lines, Function(line) line.StartsWith("Human"))
    End Sub

    ' 5 is raised to the least length, 9.
    <Fact>
    Public Sub SplitsRowsAtTheSegmentLength()
        Using form = Opened(ThreeSequences)
            Click(form, "ChangeSegmentLengthToolStripMenuItem", Typed("5"))
            ' The 15 bases split into a first row of 9 and a second row holding the remaining 6,
            ' TGACCC.
            Dim lines = Viewer.Lines(form, "rtbInput")
            Assert.Contains("Human  " & vbTab & "ATGAGAATA", lines)
            Assert.Contains("Human  " & vbTab & "TGACCC", lines)
        End Using
    End Sub

    <Fact>
    Public Sub RefusesASegmentLengthThatIsNotANumber()
        Using form = Opened(ThreeSequences)
            ' Answering records the input box first and then the error message box, which gets no
            ' answer and is closed; Last picks the error.
            Dim messages = Click(form, "ChangeSegmentLengthToolStripMenuItem", Typed("abc"))
            Assert.Equal("Unable to determine how long of a segment you want to display.", messages.Last())
        End Using
    End Sub

    <Fact>
    Public Sub AppliesTheChosenFontSizeToBothBoxes()
        ' No file is opened here, so the font size is set on an empty viewer. The radio button is
        ' clicked before OK.
        Using form As New frmSequenceViewer
            form.Show()
            Click(form, "FontSizeToolStripMenuItem", Pressed("Large (24 pt)", "OK"))
            Assert.Equal(24.0F, Box(form, "rtbInput").Font.Size)
            Assert.Equal(24.0F, Box(form, "rtbOutput").Font.Size)
        End Using
    End Sub

    <Fact>
    Public Sub NoSequenceChosenShowsNoneSelected()
        Using form = Opened(ThreeSequences)
            Click(form, "ChooseWhichSequencesToDisplayToolStripMenuItem", Pressed("None", "OK"))
            Assert.Equal("No sequences selected.", Box(form, "rtbInput").Text)
        End Using
    End Sub
End Class
