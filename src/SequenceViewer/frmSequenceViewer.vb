' Lets a user load a sequence file, view the sequences interleaved in fixed-length blocks, and
' build a table of pairwise differences. The CSequences object in mSequences is created by the
' Open handler and read by most other actions, which show a prompt and stop while it is Nothing.
' Display settings (segment length, all positions versus only those differing from the reference,
' DNA versus amino acid, per-sequence visibility) live in fields; menu handlers change them and
' then call DisplaySequences to rebuild the input box. The differences table goes to the output
' tab, and its menu item stays hidden until the Analysis menu password is entered.
Imports System.Text

Namespace SequenceViewer
Public Class frmSequenceViewer

    ''' <summary>
    ''' Nothing until a file loads successfully; it is reset to Nothing when opening is cancelled or
    ''' fails.
    ''' </summary>
    Private mSequences As CSequences
    ''' <summary>
    ''' Number of positions shown per interleaved block; kept between 9 and 3000 by the
    ''' segment-length handler and kept when another file is opened.
    ''' </summary>
    Private NbpSegment As Integer = 120
    Private ShowAllBasePairs As Boolean = True
    Private blnDNA As Boolean = True

    Private mblnPasswordEntered As Boolean = False
    ''' <summary>
    ''' Parallel to the sequence indices of mSequences: entry i decides whether sequence i appears
    ''' in the views and in the differences table; resized and set all True on each open.
    ''' </summary>
    Private DisplaySequence() As Boolean

#Region "Menus"

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ' Only the selection of whichever rich text box has focus is copied; with any other
        ' control focused nothing happens.
        If Me.ActiveControl Is rtbInput Then
            Clipboard.SetDataObject(rtbInput.SelectedText)
        End If
        If Me.ActiveControl Is rtbOutput Then
            Clipboard.SetDataObject(rtbOutput.SelectedText)
        End If
    End Sub

    Private Sub ChangeSegmentLengthToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSegmentLengthToolStripMenuItem.Click
        If mSequences Is Nothing Then
            MessageBox.Show("You need to open a sequence file first.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' CInt throws on empty or non-numeric input, including a cancelled InputBox, so the catch
        ' reports it and keeps the old length; "12.6" would round to 13.
        Try
            NbpSegment = CInt(InputBox("DNA segment length = ", ""))
        Catch ex As Exception
            MessageBox.Show("Unable to determine how long of a segment you want to display.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' Out-of-range values are clamped rather than rejected, e.g. 5 becomes 9 and 5000 becomes
        ' 3000.
        If NbpSegment < 9 Then NbpSegment = 9 'To prevent errors
        If NbpSegment > 3000 Then NbpSegment = 3000 'To prevent errors
        DisplaySequences()
    End Sub

    Private Sub OpenToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem1.Click
        Dim strInputFile As String = Files_GetFileNameToOpen("Sequence file (*.txt) | *.txt", "Name of file to open?")
        ' A cancelled dialog drops any previously loaded data, so later actions ask for a file
        ' again.
        If strInputFile = "" Then
            mSequences = Nothing
            Exit Sub
        End If
        ' Repaints the form after the dialog closes, before the file read begins.
        Me.Refresh()
        Me.Update()

        Dim i As Integer
        With Me
            .rtbInput.Text = ""
            .rtbOutput.Text = "" 'Clear text from any previous calculation.
        End With

        'Read the sequence file
        mSequences = New CSequences
        If Not mSequences.OpenSequenceFile(strInputFile) Then
            mSequences = Nothing
            Exit Sub
        End If

        ' Every sequence starts visible; earlier choices are not carried over to a new file.
        ReDim DisplaySequence(0 To mSequences.NSequences - 1)
        For i = 0 To mSequences.NSequences - 1
            DisplaySequence(i) = True
        Next i

        'Show DNA sequences
        blnDNA = True
        rtbInput.Text = mSequences.SequencesToStringInterleaved(NbpSegment, ShowAllBasePairs, DisplaySequence)

        'Show Input Page
        tabsData.SelectedTab = tabInput
    End Sub

    Private Sub ShowAllBasePairsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAllBasePairsToolStripMenuItem.Click
        If mSequences Is Nothing Then
            MessageBox.Show("You need to open a sequence file first.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ShowAllBasePairs = True
        DisplaySequences()

    End Sub

    Private Sub ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem.Click
        If mSequences Is Nothing Then
            MessageBox.Show("You need to open a sequence file first.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ShowAllBasePairs = False
        DisplaySequences()

    End Sub

#End Region

#Region "Analysis"

    Private Sub NumberOfDifferencesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumberOfDifferencesToolStripMenuItem.Click
        Dim PairwiseDifferences(,) As Integer
        Dim iHeader As Integer
        Dim strRowNumber As String
        Dim iRow, iColumn As Integer
        Dim MaxLengthIDs As Integer
        Dim iLastDisplayed As Integer

        Dim strOutput As New StringBuilder

        If mSequences Is Nothing Then
            MessageBox.Show("You need to open a sequence file first.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Matrix indexed by sequence number in both dimensions; only the off-diagonal cells are
        ' read below.
        PairwiseDifferences = mSequences.NDifferences

        'Determine last sequence to be displaied
        iLastDisplayed = 0
        With mSequences
            MaxLengthIDs = .MaxLSequenceIDs
            For iColumn = 0 To mSequences.NSequences - 1
                If DisplaySequence(iColumn) Then iLastDisplayed = iColumn
            Next
        End With

        With strOutput
            'Print file name and size
            .Append(Now & vbCrLf)
            .AppendLine()
            .Append("File:       " & System.IO.Path.GetFileName(mSequences.strPath) & vbCrLf)
            .Append("# Sequences: " & mSequences.NSequences & vbCrLf)
            .Append("# Nucleotides: " & mSequences.Nbp & vbCrLf)
            .AppendLine()
            .AppendLine()
            .Append("NUMBER OF DIFFERENCES BETWEEN EACH PAIR OF SEQUENCES" & vbCrLf)
            .AppendLine()
            .AppendLine()

        End With

        'Header at start of line
        strOutput.Append(Space(MaxLengthIDs + 4) & vbTab)
        For iHeader = 0 To mSequences.NSequences - 1
            If DisplaySequence(iHeader) Then
                strOutput.Append(CStr(iHeader + 1) & ".")
                If iHeader < iLastDisplayed Then strOutput.Append(vbTab)
            End If
        Next
        strOutput.AppendLine()
        strOutput.AppendLine()

        For iRow = 0 To mSequences.NSequences - 1
            If DisplaySequence(iRow) Then
                ' "1." becomes "1.  "; PadRight never truncates, so numbers of four or more
                ' characters widen that row's prefix.
                strRowNumber = (CStr(iRow + 1) & ".").PadRight(4)
                strOutput.Append(strRowNumber & mSequences.SequenceIDs(iRow).PadRight(MaxLengthIDs) & vbTab)
                For iColumn = 0 To mSequences.NSequences - 1
                    If DisplaySequence(iColumn) Then
                        If iRow = iColumn Then
                            ' The diagonal gets a dash instead of comparing a sequence with
                            ' itself.
                            strOutput.Append("-")
                        Else
                            strOutput.Append(PairwiseDifferences(iRow, iColumn))
                        End If
                        If iColumn < iLastDisplayed Then strOutput.Append(vbTab)
                    End If
                Next iColumn
                If iRow < iLastDisplayed Then strOutput.AppendLine()
            End If
        Next iRow

        With strOutput
            ' The last row has no newline of its own, so these three lines provide the spacing
            ' before the footer.
            .AppendLine()
            .AppendLine()
            .AppendLine()
            .Append("Output is <tab> delimitted so that it can be copied and pasted onto a spreadsheet.")
        End With
        rtbOutput.Text = strOutput.ToString

        'Show output page
        tabsData.SelectedTab = tabOutput

    End Sub

    Private Sub WriteDataToFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strOutFile As String

        If mSequences Is Nothing Then
            MessageBox.Show("You need to open a sequence file first.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        strOutFile = Files_GetFileNameToSaveAs("Sequence file (*.txt) | *.txt", "Name of file to save to?")
        If strOutFile = "" Then Exit Sub

        ' Writes the file form of the sequences using the current segment length, after the user
        ' picks a destination.
        Files_WriteToFile(strOutFile, mSequences.SequencesToString_ForFile(NbpSegment))
    End Sub

    Private Sub ExportSequencesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
#End Region

    Private Sub frmSequenceViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The differences item stays hidden until the Analysis menu password has been entered.
        NumberOfDifferencesToolStripMenuItem.Visible = False
    End Sub

    Private Sub AboutToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem1.Click
        Dim strAbout As String = "Sequence Viewer for Students 1.0" & vbCrLf & vbCrLf & vbCrLf & "Jane Doe" & vbCrLf & vbCrLf & "Department of Ecology" & vbCrLf & "Example University" & vbCrLf & "Springfield, ST 00000" & vbCrLf & vbCrLf & "jdoe@university.example"
        MessageBox.Show(strAbout, "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub FontSizeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSizeToolStripMenuItem.Click
        My.Forms.frmChooseFont.ShowDialog()
        ' Keeps each box's font family and applies the size read from the font dialog after it
        ' closes.
        rtbInput.Font = New Font(rtbInput.Font.Name, CSng(My.Forms.frmChooseFont.FontSize))
        rtbOutput.Font = New Font(rtbOutput.Font.Name, CSng(My.Forms.frmChooseFont.FontSize))
    End Sub

    Private Sub ChooseWhichSequencesToDisplayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChooseWhichSequencesToDisplayToolStripMenuItem.Click
        Dim frmChoose As New frmChooseSequences
        Dim i, j, k As Integer

        If mSequences Is Nothing Then
            MessageBox.Show("You need to open a sequence file first.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Items are added in sequence order, so list index i is sequence i, and the check state
        ' mirrors DisplaySequence.
        For i = 0 To mSequences.NSequences - 1
            frmChoose.chkChooseSequences.Items.Add(mSequences.SequenceIDs(i))
            If DisplaySequence(i) Then frmChoose.chkChooseSequences.SetItemChecked(i, True)
        Next i
        frmChoose.ShowDialog()
        ' If the dialog is not confirmed, the current visibility flags stay untouched.
        If Not frmChoose.blnOK Then Exit Sub

        ' Everything is cleared first and only the checked indices are set, so unchecking all
        ' items hides every sequence.
        For j = 0 To mSequences.NSequences - 1
            DisplaySequence(j) = False
        Next j
        For Each k In frmChoose.chkChooseSequences.CheckedIndices
            DisplaySequence(k) = True
        Next
        DisplaySequences()
    End Sub

    Private Sub TranslateIntoAminoAcidSequenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ShowAminoAcidSequenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAminoAcidSequenceToolStripMenuItem.Click
        If mSequences Is Nothing Then
            MessageBox.Show("You need to open a sequence file first.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Not mSequences.AminoAcidSequencesAvailable Then
            ' Reasons are checked in order: no genetic code, then a length that is not a multiple
            ' of 3, then a general message.
            If mSequences.GeneticCode = CSequences.GeneticCodes.NONE Then
                MessageBox.Show("These sequences cannot be translated.", "Sequence Viewer for Students", MessageBoxButtons.OK)
                Exit Sub
            End If
            ' Compares the quotient with its integer part, e.g. 10 / 3 = 3.33 against 3 fails,
            ' while 12 / 3 = 4 passes.
            If Not (mSequences.Nbp / 3 = Int(mSequences.Nbp / 3)) Then
                MessageBox.Show("Unable to translate. The number of base pairs in the DNA sequence must be a multiple of 3.")
                Exit Sub
            End If
            MessageBox.Show("Amino acid sequences are not availble for this data.")
            Exit Sub
        End If
        If mSequences.AminoAcidSequencesAvailable Then blnDNA = False
        DisplaySequences()
    End Sub

    Private Sub ShowDNASequenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowDNASequenceToolStripMenuItem.Click
        ' No file check here, because DisplaySequences shows the open-a-file prompt itself.
        blnDNA = True
        DisplaySequences()
    End Sub

    ''' <summary>
    ''' Rebuilds the input box from the current segment length, the all/differences setting and the
    ''' visibility flags, choosing the DNA or amino acid view by blnDNA.
    ''' </summary>
    Public Sub DisplaySequences()
        If mSequences Is Nothing Then
            MessageBox.Show("You need to open a sequence file first.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If blnDNA Then rtbInput.Text = mSequences.SequencesToStringInterleaved(NbpSegment, ShowAllBasePairs, DisplaySequence)
        If Not blnDNA Then rtbInput.Text = mSequences.SequencesAminoAcidToStringInterleaved(NbpSegment, ShowAllBasePairs, DisplaySequence)
    End Sub

    Private Sub AnalysisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnalysisToolStripMenuItem.Click
        ' Once the password has been accepted this handler does nothing more for the rest of the
        ' session.
        If Not mblnPasswordEntered Then
            Dim strPassword As String = InputBox("You need to enter a password to access this menu.", "Sequence Veiwer for Students")
            If strPassword = "" Then Exit Sub
            ' The comparison ignores case; a wrong entry only shows a message and allows another
            ' try on the next click.
            If strPassword.ToUpper = "DNA" Then
                mblnPasswordEntered = True
                NumberOfDifferencesToolStripMenuItem.Visible = True
                MessageBox.Show("You can now use this function.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Password incorrect.", "Sequence Viewer for Students", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

End Class

End Namespace
