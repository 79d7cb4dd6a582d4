Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text


Namespace SequenceViewer
Module Functions_from_Library

    ' ----------------------
    Public Function Files_GetFileNameToSaveAs(ByVal strFilter As String, Optional ByVal strTitle As String = "") As String

        ' The chosen file is deleted as soon as the dialog closes, before anything is written, so
        ' later appending writes start from nothing. The ShowDialog result is not checked, so a
        ' cancelled dialog returns "".
        Dim oMySaveFileDialog As New SaveFileDialog

        With oMySaveFileDialog
            .Filter = strFilter
            .Title = strTitle
            .OverwritePrompt = True
            .ShowDialog()
        End With

        If System.IO.File.Exists(oMySaveFileDialog.FileName) = True Then
            System.IO.File.Delete(oMySaveFileDialog.FileName)
        End If

        Return oMySaveFileDialog.FileName

    End Function

    ' ----------------------
    Public Function Files_WriteToFile(ByVal strPath As String, ByVal strOutput As String) As Boolean

        ' Opens in append mode, so each call adds to the end of the file. ASCII encoding writes
        ' non-ASCII characters as "?". An empty path, or any exception, returns False with no
        ' message.
        If strPath = "" OrElse strPath = Nothing Then
            Return False
        End If

        Try

            Using objFilePart As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strPath, True, Encoding.ASCII)
                objFilePart.Write(strOutput)
            End Using

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ' ----------------------
    Public Function Files_GetFileNameToOpen(ByVal strFilter As String, Optional ByVal strTitle As String = "") As String

        ' Returns "" when the dialog is cancelled, since the ShowDialog result is not checked.
        Dim oMyOpenFileDialog As New OpenFileDialog

        With oMyOpenFileDialog
            .Filter = strFilter
            .Title = strTitle
            .ShowDialog()
        End With

        Return oMyOpenFileDialog.FileName

    End Function

    ' ----------------------
    Public Sub Strings_GetNextString(ByRef CompleteString As String, ByRef FirstString As String, Optional ByVal Junk1 As String = "", Optional ByVal Junk2 As String = "", Optional ByVal Junk3 As String = "", Optional ByVal Junk4 As String = "", Optional ByVal Junk5 As String = "", Optional ByVal Junk6 As String = "")

        ' Splits the leading token of CompleteString into FirstString and leaves the remainder in
        ' CompleteString; both are ByRef. CompleteString is first trimmed of spaces and tabs at
        ' both ends, but not of CR or LF. With Junk1 "COMMA", "  ab,,cd" gives FirstString "ab"
        ' and CompleteString "cd". With no delimiter present, the whole string goes to FirstString
        ' and CompleteString becomes "".
        Dim NextChar As String
        Dim i As Integer
        Dim j As Integer
        Dim CharNumber As Integer
        Dim OtherLFChar As String = Nothing

        ' 20130212: This block was added, to help
        ' prevent the problem that the Trim function
        ' can highlight: Setting a CompleteString
        ' equal to itself, and simply trimming it,
        ' caused something very strange. The result
        ' was that it would not reduce the string
        ' in size, but the code would still act
        ' like it had been trimmed. Weird.
        '
        ' It is not so weird now, actually. If the
        ' string has been trimmed, during the parsing
        ' as soon as it is replace by itself the whole
        ' parse fails, because Right(CompleteString,0) = ""
        '
        ' However, if the value is being set by Trim()
        ' to a variable, then the variable is not the
        ' same as the thing being trimmed, and so its
        ' value does not get destroyed by the parse function.
        CompleteString = CompleteString.Trim(ControlChars.Tab, " "c)

        ' 20100503: This interprets junk as a list of up to six items (but need not be six)
        ' and also uses "words" to describe how it should be parsed, e.g.:
        ' ^ means Shift-6 on a keyboard (i.e. a Circumflex). <== 20130608: Do not use this anymore except as an input -- MSWord does not accept it as a literal input. It can be used in the quotations form, e.g. "^" can be entered.
        ' SPACE means press the space bar
        ' TAB means press the tab key
        ' FSLASH means forward slash, BSLASH means backward slash ( / \ )
        ' QUOTE means double quotes, COMMA means a comma, COLON means a colon (" , : )

        ' 20120801: I decided to use LINEFEED to an alternate CRLF, by sensing both
        ' Chr(13)+Chr(10) and Chr(10)+Chr(13), and treating it as just one token
        ' rather than as two tokens.

        ' 20090214: Removed use of Chr(94) and replaced it with the literal "^".
        ' This way, any other character can also be used, as long as it is fed to
        ' the program in quotation marks (but no caret is required, unless you are
        ' setting it as the token).

        Select Case Junk1

            ' Only these keywords are translated; any other value is used exactly as given.
            Case "SPACE"
                Junk1 = " "

            Case "TAB"
                Junk1 = vbTab ' Chr(9)

            Case "FSLASH"
                Junk1 = "/"

            Case "BSLASH"
                Junk1 = "\"

            Case "QUOTE"
                Junk1 = ControlChars.Quote

            Case "COMMA"
                Junk1 = ","

            Case "COLON"
                Junk1 = ":"

            ' LINEFEED also makes CR a delimiter through OtherLFChar, so LF, CR, CRLF and LFCR
            ' line endings all break a token.
            Case "LINEFEED"
                Junk1 = vbLf ' Chr(10)
                OtherLFChar = vbCr ' Chr(13)

        End Select

        Select Case Junk2

            Case "SPACE"
                Junk2 = " "

            Case "TAB"
                Junk2 = vbTab ' Chr(9)

            Case "FSLASH"
                Junk2 = "/"

            Case "BSLASH"
                Junk2 = "\"

            Case "QUOTE"
                Junk2 = ControlChars.Quote

            Case "COMMA"
                Junk2 = ","

            Case "COLON"
                Junk2 = ":"
            Case "LINEFEED"
                Junk2 = vbLf ' Chr(10)
                OtherLFChar = vbCr ' Chr(13)

            Case ""

        End Select

        Select Case Junk3

            Case "SPACE"
                Junk3 = " "

            Case "TAB"
                Junk3 = vbTab ' Chr(9)

            Case "FSLASH"
                Junk3 = "/"

            Case "BSLASH"
                Junk3 = "\"

            Case "QUOTE"
                Junk3 = ControlChars.Quote

            Case "COMMA"
                Junk3 = ","

            Case "COLON"
                Junk3 = ":"
            Case "LINEFEED"
                Junk3 = vbLf ' Chr(10)
                OtherLFChar = vbCr ' Chr(13)

            Case ""

        End Select

        Select Case Junk4

            Case "SPACE"
                Junk4 = " "

            Case "TAB"
                Junk4 = vbTab ' Chr(9)

            Case "FSLASH"
                Junk4 = "/"

            Case "BSLASH"
                Junk4 = "\"

            Case "QUOTE"
                Junk4 = ControlChars.Quote

            Case "COMMA"
                Junk4 = ","

            Case "COLON"
                Junk4 = ":"
            Case "LINEFEED"
                Junk4 = vbLf ' Chr(10)
                OtherLFChar = vbCr ' Chr(13)

            Case ""

        End Select

        Select Case Junk5

            Case "SPACE"
                Junk5 = " "

            Case "TAB"
                Junk5 = vbTab ' Chr(9)

            Case "FSLASH"
                Junk5 = "/"

            Case "BSLASH"
                Junk5 = "\"

            Case "QUOTE"
                Junk5 = ControlChars.Quote

            Case "COMMA"
                Junk5 = ","

            Case "COLON"
                Junk5 = ":"
            Case "LINEFEED"
                Junk5 = vbLf ' Chr(10)
                OtherLFChar = vbCr ' Chr(13)

            Case ""

        End Select

        Select Case Junk6

            Case "SPACE"
                Junk6 = " "

            Case "TAB"
                Junk6 = vbTab ' Chr(9)

            Case "FSLASH"
                Junk6 = "/"

            Case "BSLASH"
                Junk6 = "\"

            Case "QUOTE"
                Junk6 = ControlChars.Quote

            Case "COMMA"
                Junk6 = ","

            Case "COLON"
                Junk6 = ":"
            Case "LINEFEED"
                Junk6 = vbLf ' Chr(10)
                OtherLFChar = vbCr ' Chr(13)

            Case ""

        End Select


        CharNumber = 0

        ' Each delimiter is compared with a single character, so one longer than a character, such
        ' as vbCrLf, never matches. Empty delimiters never match either. OtherLFChar stays Nothing
        ' unless LINEFEED is given, and Nothing compares equal to "", which no single character
        ' is.
        For i = 1 To Len(CompleteString)

            NextChar = Mid$(CompleteString, i, 1)

            If NextChar = Junk1 Then
                Exit For
            End If

            If NextChar = Junk2 Then
                Exit For
            End If

            If NextChar = Junk3 Then
                Exit For
            End If

            If NextChar = Junk4 Then
                Exit For
            End If

            If NextChar = Junk5 Then
                Exit For
            End If

            If NextChar = Junk6 Then
                Exit For
            End If

            If NextChar = OtherLFChar Then
                Exit For
            End If

            CharNumber = CharNumber + 1
        Next i

        ' If the string starts with a delimiter, CharNumber stays 0 and FirstString is "".
        FirstString = Microsoft.VisualBasic.Left(CompleteString, CharNumber)
        CompleteString = Microsoft.VisualBasic.Right(CompleteString, Len(CompleteString) - CharNumber)

        ' The whole run of delimiters after the token is removed, so adjacent delimiters yield no
        ' empty tokens: "a,,b" gives "a" and then "b".
        j = 0
        For i = 1 To Len(CompleteString)
            NextChar = Mid(CompleteString, i, 1)
            If NextChar = Junk1 Then
                j = j + 1
            ElseIf NextChar = Junk2 Then
                j = j + 1
            ElseIf NextChar = Junk3 Then
                j = j + 1
            ElseIf NextChar = Junk4 Then
                j = j + 1
            ElseIf NextChar = Junk5 Then
                j = j + 1
            ElseIf NextChar = Junk6 Then
                j = j + 1
            ElseIf NextChar = OtherLFChar Then
                j = j + 1
            Else
                Exit For
            End If
        Next i

        CompleteString = Microsoft.VisualBasic.Right(CompleteString, Len(CompleteString) - j)

    End Sub

End Module
End Namespace
