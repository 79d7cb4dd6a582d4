' Parses FASTA text into per-record line lists, tracks a current record and a position in it, and
' writes sequence objects out as FASTA. GetSequencesFromText adds lists to AllLists, records
' header titles in currentTitleList and points currentList at its first new record. The GoTo
' methods then keep currentListIndex inside currentList. SaveSequencesAsFASTA pairs each entry
' with the title at the same index in currentTitleList.
Namespace SequenceViewer
Class Class_Sequence_List
    Public NotOverridable Overrides Function ToString() As String

        Return "Sequence list (but call the object currentList)"

    End Function

    Public AllLists As ArrayList() = New ArrayList() {}
    Public currentList As ArrayList
    Public currentTitleList As ArrayList
    Public currentCommentList As ArrayList
    Public currentListIndex As Integer

    Public Sub GoToNextSequence()

        ' Stays at the last index; with an empty list, Count - 1 is -1 and nothing changes.
        If currentListIndex < (Me.currentList.Count - 1) Then
            Me.currentListIndex = Me.currentListIndex + 1
        End If

    End Sub

    Public Sub GoToPreviousSequence()

        If currentListIndex > 0 Then
            Me.currentListIndex = Me.currentListIndex - 1
        End If

    End Sub

    Public Sub GoToSequence(ByVal i As Integer)

        ' Out-of-range values are ignored rather than clamped.
        If i >= 0 AndAlso i <= (Me.currentList.Count - 1) Then
            Me.currentListIndex = i
        End If

    End Sub

    Public Sub SaveSequencesAsFASTA(ByVal strWriteToPath As String, ByVal currentSequencesList As ArrayList)

        If strWriteToPath = "" OrElse strWriteToPath = Nothing Then
            Exit Sub
        End If

        ' Files_WriteToFile appends, so an existing file is removed first and each record is then
        ' added with one write.
        If System.IO.File.Exists(strWriteToPath) = True Then
            System.IO.File.Delete(strWriteToPath)
        End If

        Dim tmpSequence As Class_Sequence()
        Dim tmpString As String
        Dim tmpRest As String

        For i = 0 To currentSequencesList.Count - 1
            ' Each entry must be a Class_Sequence array; all its sequences go under one header
            ' line.
            tmpSequence = CType(currentSequencesList(i), Class_Sequence())

            tmpString = ">" & CType(currentTitleList(i), String) & vbCrLf

            For j = 0 To tmpSequence.Length - 1

                ' Lines wrap at 60 characters, so a 150-base sequence is written as lines of 60,
                ' 60 and 30. A copy of each Sequence field is emptied as it is written, so the
                ' objects keep their sequences.
                tmpRest = tmpSequence(j).Sequence
                Do While tmpRest.Length > 0

                    If tmpRest.Length > 60 Then
                        tmpString = tmpString & tmpRest.Substring(0, 60) & vbCrLf
                        tmpRest = tmpRest.Substring(60)
                    Else
                        tmpString = tmpString & tmpRest & vbCrLf
                        tmpRest = ""
                    End If

                Loop

            Next j

            Files_WriteToFile(strWriteToPath, tmpString)

        Next i

    End Sub

    Public Sub GetSequencesFromText(ByVal FileText As String)

        Dim NewString As String
        Dim NewLine As String
        Dim CaptureSequence As Boolean
        Dim LineNumber As Long
        Dim ListNumber As Long

        System.Windows.Forms.Application.DoEvents()

        NewLine = "LINEFEED"

        ' The loop below reads the first line too.
        NewString = FileText

        ' Grows AllLists by one; the ReDim to ListNumber that follows keeps the same size.
        ReDim Preserve Me.AllLists(Me.AllLists.Length)
        ListNumber = Me.AllLists.Length - 1

        ReDim Preserve Me.AllLists(ListNumber)
        Me.AllLists(ListNumber) = New ArrayList

        Me.currentTitleList = New ArrayList

        Me.currentCommentList = New ArrayList

        Do While NewString.Length > 0

            ' Trims leading tabs and spaces from NewString, cuts the next line into FileText, and
            ' drops the CR and LF characters after it.
            Strings_GetNextString(NewString, FileText, NewLine)
            LineNumber = LineNumber + 1

            If FileText.Length = 0 Then
                Continue Do
            End If

            ' The header line becomes the first entry of the new record's list; lines before the
            ' first header are not kept.
            If FileText.Substring(0, 1) = ">" Then
                CaptureSequence = True
                Me.currentTitleList.Add(FileText.Substring(1).Trim)

                ReDim Preserve Me.AllLists(Me.AllLists.Length)
                ListNumber = Me.AllLists.Length - 1

                ReDim Preserve Me.AllLists(ListNumber)
                Me.AllLists(ListNumber) = New ArrayList


            End If

            If CaptureSequence = True Then
                Me.AllLists(ListNumber).Add(FileText)
            End If


        Loop

        ' With two lists already stored and three headers in the text, AllLists grows to 6 and
        ' currentList is entry 6 - 3 = 3.
        Me.currentListIndex = 0
        ' The first record of this text, or its empty list of lines before any header.
        Me.currentList = Me.AllLists(Me.AllLists.Length - Math.Max(Me.currentTitleList.Count, 1))

    End Sub

    ''' <summary>
    ''' Each element must be a Class_Sequence; it is changed in place.
    ''' </summary>
    Public Sub CollapseToNACGT(ByVal v As ArrayList)

        For i = 0 To v.Count - 1

            CType(v(i), Class_Sequence).CollapseToNACGT()

        Next

    End Sub

End Class
End Namespace
