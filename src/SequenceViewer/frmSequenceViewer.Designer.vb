Namespace SequenceViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSequenceViewer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabsData = New System.Windows.Forms.TabControl
        Me.tabInput = New System.Windows.Forms.TabPage
        Me.rtbInput = New System.Windows.Forms.RichTextBox
        Me.tabOutput = New System.Windows.Forms.TabPage
        Me.rtbOutput = New System.Windows.Forms.RichTextBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumberOfDifferencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DisplayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowDNASequenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowAminoAcidSequenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ShowAllBasePairsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ChangeSegmentLengthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.FontSizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ChooseWhichSequencesToDisplayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.tabsData.SuspendLayout()
        Me.tabInput.SuspendLayout()
        Me.tabOutput.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabsData
        '
        Me.tabsData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabsData.Controls.Add(Me.tabInput)
        Me.tabsData.Controls.Add(Me.tabOutput)
        Me.tabsData.ItemSize = New System.Drawing.Size(67, 18)
        Me.tabsData.Location = New System.Drawing.Point(22, 50)
        Me.tabsData.Name = "tabsData"
        Me.tabsData.SelectedIndex = 0
        Me.tabsData.Size = New System.Drawing.Size(750, 500)
        Me.tabsData.TabIndex = 18
        Me.tabsData.TabStop = False
        '
        'tabInput
        '
        Me.tabInput.Controls.Add(Me.rtbInput)
        Me.tabInput.Location = New System.Drawing.Point(4, 22)
        Me.tabInput.Name = "tabInput"
        Me.tabInput.Size = New System.Drawing.Size(742, 474)
        Me.tabInput.TabIndex = 16
        Me.tabInput.Text = "Input"
        Me.tabInput.UseVisualStyleBackColor = True
        '
        'rtbInput
        '
        Me.rtbInput.AcceptsTab = True
        Me.rtbInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbInput.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInput.Location = New System.Drawing.Point(0, 0)
        Me.rtbInput.Name = "rtbInput"
        Me.rtbInput.Size = New System.Drawing.Size(742, 474)
        Me.rtbInput.TabIndex = 1
        Me.rtbInput.TabStop = False
        Me.rtbInput.Text = ""
        Me.rtbInput.WordWrap = False
        '
        'tabOutput
        '
        Me.tabOutput.Controls.Add(Me.rtbOutput)
        Me.tabOutput.Location = New System.Drawing.Point(4, 22)
        Me.tabOutput.Name = "tabOutput"
        Me.tabOutput.Size = New System.Drawing.Size(742, 474)
        Me.tabOutput.TabIndex = 19
        Me.tabOutput.Text = "Output"
        Me.tabOutput.UseVisualStyleBackColor = True
        '
        'rtbOutput
        '
        Me.rtbOutput.AcceptsTab = True
        Me.rtbOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbOutput.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbOutput.Location = New System.Drawing.Point(0, 0)
        Me.rtbOutput.Name = "rtbOutput"
        Me.rtbOutput.Size = New System.Drawing.Size(742, 474)
        Me.rtbOutput.TabIndex = 2
        Me.rtbOutput.TabStop = False
        Me.rtbOutput.Text = ""
        Me.rtbOutput.WordWrap = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.AnalysisToolStripMenuItem, Me.DisplayToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(792, 24)
        Me.MenuStrip1.TabIndex = 19
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem1})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenToolStripMenuItem1
        '
        Me.OpenToolStripMenuItem1.Name = "OpenToolStripMenuItem1"
        Me.OpenToolStripMenuItem1.Size = New System.Drawing.Size(281, 22)
        Me.OpenToolStripMenuItem1.Text = "Open text file containing DNA sequences"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'AnalysisToolStripMenuItem
        '
        Me.AnalysisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberOfDifferencesToolStripMenuItem})
        Me.AnalysisToolStripMenuItem.Name = "AnalysisToolStripMenuItem"
        Me.AnalysisToolStripMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.AnalysisToolStripMenuItem.Text = "Analysis"
        '
        'NumberOfDifferencesToolStripMenuItem
        '
        Me.NumberOfDifferencesToolStripMenuItem.Name = "NumberOfDifferencesToolStripMenuItem"
        Me.NumberOfDifferencesToolStripMenuItem.Size = New System.Drawing.Size(369, 22)
        Me.NumberOfDifferencesToolStripMenuItem.Text = "Count number of base pair differences between sequences"
        '
        'DisplayToolStripMenuItem
        '
        Me.DisplayToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowDNASequenceToolStripMenuItem, Me.ShowAminoAcidSequenceToolStripMenuItem, Me.ToolStripSeparator4, Me.ShowAllBasePairsToolStripMenuItem, Me.ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem, Me.ToolStripSeparator2, Me.ChangeSegmentLengthToolStripMenuItem, Me.ToolStripSeparator1, Me.FontSizeToolStripMenuItem, Me.ToolStripSeparator3, Me.ChooseWhichSequencesToDisplayToolStripMenuItem})
        Me.DisplayToolStripMenuItem.Name = "DisplayToolStripMenuItem"
        Me.DisplayToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.DisplayToolStripMenuItem.Text = "Display"
        '
        'ShowDNASequenceToolStripMenuItem
        '
        Me.ShowDNASequenceToolStripMenuItem.Name = "ShowDNASequenceToolStripMenuItem"
        Me.ShowDNASequenceToolStripMenuItem.Size = New System.Drawing.Size(440, 22)
        Me.ShowDNASequenceToolStripMenuItem.Text = "Show DNA sequence"
        '
        'ShowAminoAcidSequenceToolStripMenuItem
        '
        Me.ShowAminoAcidSequenceToolStripMenuItem.Name = "ShowAminoAcidSequenceToolStripMenuItem"
        Me.ShowAminoAcidSequenceToolStripMenuItem.Size = New System.Drawing.Size(440, 22)
        Me.ShowAminoAcidSequenceToolStripMenuItem.Text = "Show amino acid sequence"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(437, 6)
        '
        'ShowAllBasePairsToolStripMenuItem
        '
        Me.ShowAllBasePairsToolStripMenuItem.Name = "ShowAllBasePairsToolStripMenuItem"
        Me.ShowAllBasePairsToolStripMenuItem.Size = New System.Drawing.Size(440, 22)
        Me.ShowAllBasePairsToolStripMenuItem.Text = "Show all base pairs (or amino acids)"
        '
        'ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem
        '
        Me.ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem.Name = "ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem"
        Me.ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem.Size = New System.Drawing.Size(440, 22)
        Me.ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem.Text = "Show only base pairs or amino acids that are different from first sequence"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(437, 6)
        '
        'ChangeSegmentLengthToolStripMenuItem
        '
        Me.ChangeSegmentLengthToolStripMenuItem.Name = "ChangeSegmentLengthToolStripMenuItem"
        Me.ChangeSegmentLengthToolStripMenuItem.Size = New System.Drawing.Size(440, 22)
        Me.ChangeSegmentLengthToolStripMenuItem.Text = "Change length of segment displayed"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(437, 6)
        '
        'FontSizeToolStripMenuItem
        '
        Me.FontSizeToolStripMenuItem.Name = "FontSizeToolStripMenuItem"
        Me.FontSizeToolStripMenuItem.Size = New System.Drawing.Size(440, 22)
        Me.FontSizeToolStripMenuItem.Text = "Change font size"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(437, 6)
        '
        'ChooseWhichSequencesToDisplayToolStripMenuItem
        '
        Me.ChooseWhichSequencesToDisplayToolStripMenuItem.Name = "ChooseWhichSequencesToDisplayToolStripMenuItem"
        Me.ChooseWhichSequencesToDisplayToolStripMenuItem.Size = New System.Drawing.Size(440, 22)
        Me.ChooseWhichSequencesToDisplayToolStripMenuItem.Text = "Choose which sequences to display"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem1})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'AboutToolStripMenuItem1
        '
        Me.AboutToolStripMenuItem1.Name = "AboutToolStripMenuItem1"
        Me.AboutToolStripMenuItem1.Size = New System.Drawing.Size(114, 22)
        Me.AboutToolStripMenuItem1.Text = "About"
        '
        'frmSequenceViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me.tabsData)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "frmSequenceViewer"
        Me.Text = "SequenceViewer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tabsData.ResumeLayout(False)
        Me.tabInput.ResumeLayout(False)
        Me.tabOutput.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabsData As System.Windows.Forms.TabControl
    Friend WithEvents tabInput As System.Windows.Forms.TabPage
    Friend WithEvents tabOutput As System.Windows.Forms.TabPage
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rtbInput As System.Windows.Forms.RichTextBox
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberOfDifferencesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rtbOutput As System.Windows.Forms.RichTextBox
    Friend WithEvents DisplayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeSegmentLengthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowAllBasePairsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowOnlyBasePairsThatAreDifferentFromReferenceSequenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ChooseWhichSequencesToDisplayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowDNASequenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowAminoAcidSequenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator

End Class
End Namespace
