''' <summary>Display > Show amino acid sequence and CSequences.TranslateSequences.</summary>
Public Class TranslationTests

    <Fact>
    Public Sub ShowsTheAminoAcidSequence()
        ' Human reads ATG AGA ATA TGA CCC, which gives Met Arg Ile, a stop as ***, and then Pro.
        Using form = Opened(ThreeSequences)
            Click(form, "ShowAminoAcidSequenceToolStripMenuItem")
            Assert.Contains("Human  " & vbTab & "MetArgIle***Pro", Viewer.Lines(form, "rtbInput"))
            Click(form, "ShowDNASequenceToolStripMenuItem")
            Assert.Contains("Human  " & vbTab & "ATGAGAATATGACCC", Viewer.Lines(form, "rtbInput"))
        End Using
    End Sub

    ' AGA, ATA and TGA are where the three tables differ.
    <Theory>
    <InlineData("STANDARD", "ArgIle***")>
    <InlineData("VERTEBRATE_MITOCHONDRIAL", "***MetTrp")>
    <InlineData("INVERTEBRATE_MITOCHONDRIAL", "SerMetTrp")>
    Public Sub TranslatesWithTheFilesGeneticCode(code As String, expected As String)
        ' AGAATATGA is read as AGA, ATA and TGA. The vertebrate table turns AGA into a stop, ATA
        ' into Met and TGA into Trp. The invertebrate table differs only in reading AGA as Ser.
        Dim sequences As New CSequences
        sequences.OpenSequenceFile(SequenceFile("GENETIC_CODE " & code & vbLf & "#a" & vbLf & "AGAATATGA" & vbLf))
        Assert.Equal(expected, AminoAcids(sequences, 0))
    End Sub

    ' Only the codon that mixes a gap with bases is marked, not the codons after it.
    <Fact>
    Public Sub MarksGapCodons()
        Dim sequences As New CSequences
        ' Row b splits into ATG, A-G and ATG. A codon that is all gaps, as in row a, shows as
        ' "---".
        sequences.OpenSequenceFile(SequenceFile("#a" & vbLf & "---ATGATG" & vbLf & "#b" & vbLf & "ATGA-GATG" & vbLf))
        Assert.Equal("---MetMet", AminoAcids(sequences, 0))
        Assert.Equal("Met***Met", AminoAcids(sequences, 1))
    End Sub

    <Theory>
    <InlineData("GENETIC_CODE NONE" & vbLf & "#a" & vbLf & "ATG" & vbLf, "These sequences cannot be translated.")>
    <InlineData("#a" & vbLf & "ATGA" & vbLf, "Unable to translate. The number of base pairs in the DNA sequence must be a multiple of 3.")>
    Public Sub RefusesToTranslate(text As String, message As String)
        ' Opened runs the file through File > Open, and then exactly one message box answers the
        ' translate command.
        Using form = Opened(text)
            Assert.Equal({message}, Click(form, "ShowAminoAcidSequenceToolStripMenuItem"))
        End Using
    End Sub

    <Fact>
    Public Sub OpeningAFileShowsItsDnaAgain()
        Using form = Opened(ThreeSequences)
            Click(form, "ShowAminoAcidSequenceToolStripMenuItem")
            ' "ATGA" has 4 bases, which is not a multiple of 3, so it could not be shown as amino
            ' acids. Finding it as bases shows the viewer went back to DNA on open.
            Click(form, "OpenToolStripMenuItem1", Typed(SequenceFile("#a" & vbLf & "ATGA" & vbLf)))
            Click(form, "ChangeSegmentLengthToolStripMenuItem", Typed("60"))
            Assert.Contains("a" & vbTab & "ATGA", Viewer.Lines(form, "rtbInput"))
        End Using
    End Sub

    ''' <summary>
    ''' AASequences holds one character per base site, so nine bases give nine characters, and each
    ''' codon's three-letter name fills its three sites.
    ''' </summary>
    Private Function AminoAcids(sequences As CSequences, row As Integer) As String
        Return New String(Enumerable.Range(0, sequences.Nbp).Select(Function(site) sequences.AASequences(row, site)).ToArray())
    End Function
End Class
