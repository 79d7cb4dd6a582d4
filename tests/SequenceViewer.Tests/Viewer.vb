Imports System.IO
Imports System.Reflection

' One form at a time: the forms share Mono's X11 message queue.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives frmSequenceViewer the way a user does: menu items, and the dialogs they open answered
''' in turn from a Timer while the dialog's own message loop runs.
''' </summary>
Friend Module Viewer

    Public Const ThreeSequences As String =
        "NOTE  Three short sequences" & vbLf &
        "GENETIC_CODE  STANDARD" & vbLf &
        "LABEL 4 ""ATG""" & vbLf & vbLf &
        "#Human <Homo sapiens>" & vbLf & "atgagaatatga ccc" & vbLf &
        "#Chimp" & vbLf & "ATGAGGATATGG CCC" & vbLf &
        "#Gorilla" & vbLf & "ATG-GAATTTGA CCG" & vbLf

    ''' <summary>Writes the text to a new file in a temporary folder.</summary>
    Public Function SequenceFile(text As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), "SequenceViewerTests")
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, Guid.NewGuid().ToString("N") & ".txt")
        System.IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>A shown main window with the text opened through File > Open.</summary>
    Public Function Opened(text As String) As frmSequenceViewer
        Dim form As New frmSequenceViewer
        form.Show()
        Click(form, "OpenToolStripMenuItem1", Typed(SequenceFile(text)))
        Return form
    End Function

    ''' <summary>Clicks a menu item; returns what the dialogs it opened said.</summary>
    Public Function Click(form As Form, item As String, ParamArray answers() As Action(Of Form)) As List(Of String)
        Return Answering(Sub() MenuItems(form.MainMenuStrip.Items).Single(Function(i) i.Name = item).PerformClick(), answers)
    End Function

    Private Function MenuItems(items As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
        Return items.OfType(Of ToolStripMenuItem)().SelectMany(Function(i) {CType(i, ToolStripItem)}.Concat(MenuItems(i.DropDownItems)))
    End Function

    ''' <summary>
    ''' Runs the step and answers each modal dialog it opens with the next answer; a dialog left
    ''' without one is closed. Returns each dialog's message (a message box's text, else its title).
    ''' </summary>
    Public Function Answering(stepToRun As Action, ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim messages As New List(Of String)
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim answered As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso Not answered.Contains(f)).ToArray()
                        answered.Add(dialog)
                        Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        messages.Add(If(text Is Nothing, dialog.Text, CStr(text.GetValue(dialog))))
                        If pending.Count > 0 Then pending.Dequeue()(dialog) Else dialog.Close()
                    Next
                End Sub
            timer.Start()
            stepToRun()
        End Using
        Return messages
    End Function

    ''' <summary>Types into the dialog's text box (an input box, or a file dialog's name box) and presses OK or Open.</summary>
    Public Function Typed(text As String) As Action(Of Form)
        Return Sub(dialog)
                   AllControls(dialog).First(Function(c) TypeOf c Is TextBox OrElse
                       (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)).Text = text
                   CType(AllControls(dialog).First(Function(c) TypeOf c Is Button AndAlso (c.Text = "OK" OrElse c.Text = "Open")), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>Clicks the dialog's buttons and radio buttons with these texts, in order.</summary>
    Public Function Pressed(ParamArray captions() As String) As Action(Of Form)
        Return Sub(dialog)
                   For Each caption In captions
                       Dim control = AllControls(dialog).First(Function(c) c.Text = caption)
                       If TypeOf control Is RadioButton Then CType(control, RadioButton).PerformClick() Else CType(control, Button).PerformClick()
                   Next
               End Sub
    End Function

    Public Function Box(form As Form, name As String) As RichTextBox
        Return CType(form.Controls.Find(name, True).Single(), RichTextBox)
    End Function

    ''' <summary>The box's text as lines.</summary>
    Public Function Lines(form As Form, name As String) As String()
        Return Lines(Box(form, name).Text)
    End Function

    Public Function Lines(text As String) As String()
        Return text.Replace(vbCr, "").Split(CChar(vbLf))
    End Function

    Private Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function
End Module
