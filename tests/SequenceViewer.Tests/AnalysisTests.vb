''' <summary>
''' The table of base pair differences on the Output tab. The tests begin behind the Analysis
''' password, at the menu item that the password reveals.
''' </summary>
Public Class AnalysisTests

    ' Site 4 has a gap in Gorilla, so it is left out for every pair: Human and Gorilla differ at
    ' sites 9 and 15 only.
    <Fact>
    Public Sub CountsDifferencesSkippingGapColumns()
        Using form = Opened(ThreeSequences)
            Click(form, "NumberOfDifferencesToolStripMenuItem")
            Dim lines = Viewer.Lines(form, "rtbOutput")
            Assert.Contains("1.  Human  " & vbTab & "-" & vbTab & "2" & vbTab & "2", lines)
            Assert.Contains("2.  Chimp  " & vbTab & "2" & vbTab & "-" & vbTab & "4", lines)
            Assert.Contains("3.  Gorilla" & vbTab & "2" & vbTab & "4" & vbTab & "-", lines)
        End Using
    End Sub

    <Fact>
    Public Sub LeavesHiddenSequencesOutOfTheTable()
        Using form = Opened(ThreeSequences)
            Click(form, "ChooseWhichSequencesToDisplayToolStripMenuItem",
                  Sub(dialog)
                      dialog.Controls.OfType(Of CheckedListBox)().Single().SetItemChecked(1, False)
                      Pressed("OK")(dialog)
                  End Sub)
            Click(form, "NumberOfDifferencesToolStripMenuItem")
            Dim lines = Viewer.Lines(form, "rtbOutput")
            Assert.Contains(Space(11) & vbTab & "1." & vbTab & "3.", lines)
            Assert.Contains("3.  Gorilla" & vbTab & "2" & vbTab & "-", lines)
            Assert.DoesNotContain(lines, Function(line) line.Contains("Chimp"))
        End Using
    End Sub
End Class
