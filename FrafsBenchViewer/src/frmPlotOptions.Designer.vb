<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmPlotOptions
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

    Friend WithEvents tabOptions As System.Windows.Forms.TabControl
    Friend WithEvents tabPrefs As System.Windows.Forms.TabPage
    Friend WithEvents tabNote As System.Windows.Forms.TabPage
    Friend WithEvents lblScheme As System.Windows.Forms.Label
    Friend WithEvents cboScheme As System.Windows.Forms.ComboBox
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents chkAutoOpenFolder As System.Windows.Forms.CheckBox
    Friend WithEvents chkXFrames As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowFileName As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowFileStats As System.Windows.Forms.CheckBox
    Friend WithEvents chkLimitFileStats As System.Windows.Forms.CheckBox
    Friend WithEvents lblReferenceFps As System.Windows.Forms.Label
    Friend WithEvents numReferenceFps1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents numReferenceFps2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkParseHeaderRow As System.Windows.Forms.CheckBox
    Friend WithEvents chkParseIgnoreErrors As System.Windows.Forms.CheckBox
    Friend WithEvents lblParseTimeColumn As System.Windows.Forms.Label
    Friend WithEvents numParseTimeColumn As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblParseTimeScale As System.Windows.Forms.Label
    Friend WithEvents txtParseTimeScale As System.Windows.Forms.TextBox
    Friend WithEvents lblParseStartEvent As System.Windows.Forms.Label
    Friend WithEvents numParseStartEvent As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkShowFileNote As System.Windows.Forms.CheckBox
    Friend WithEvents txtFileNote As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabOptions = New System.Windows.Forms.TabControl
        Me.tabPrefs = New System.Windows.Forms.TabPage
        Me.tabNote = New System.Windows.Forms.TabPage
        Me.lblScheme = New System.Windows.Forms.Label
        Me.cboScheme = New System.Windows.Forms.ComboBox
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.chkAutoOpenFolder = New System.Windows.Forms.CheckBox
        Me.chkXFrames = New System.Windows.Forms.CheckBox
        Me.chkShowFileName = New System.Windows.Forms.CheckBox
        Me.chkShowFileStats = New System.Windows.Forms.CheckBox
        Me.chkLimitFileStats = New System.Windows.Forms.CheckBox
        Me.lblReferenceFps = New System.Windows.Forms.Label
        Me.numReferenceFps1 = New System.Windows.Forms.NumericUpDown
        Me.numReferenceFps2 = New System.Windows.Forms.NumericUpDown
        Me.chkParseHeaderRow = New System.Windows.Forms.CheckBox
        Me.chkParseIgnoreErrors = New System.Windows.Forms.CheckBox
        Me.lblParseTimeColumn = New System.Windows.Forms.Label
        Me.numParseTimeColumn = New System.Windows.Forms.NumericUpDown
        Me.lblParseTimeScale = New System.Windows.Forms.Label
        Me.txtParseTimeScale = New System.Windows.Forms.TextBox
        Me.lblParseStartEvent = New System.Windows.Forms.Label
        Me.numParseStartEvent = New System.Windows.Forms.NumericUpDown
        Me.chkShowFileNote = New System.Windows.Forms.CheckBox
        Me.txtFileNote = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tabOptions.SuspendLayout()
        Me.tabPrefs.SuspendLayout()
        Me.tabNote.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numReferenceFps1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numReferenceFps2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numParseTimeColumn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numParseStartEvent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabOptions
        '
        Me.tabOptions.Controls.Add(Me.tabPrefs)
        Me.tabOptions.Controls.Add(Me.tabNote)
        Me.tabOptions.Location = New System.Drawing.Point(8, 8)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.SelectedIndex = 0
        Me.tabOptions.Size = New System.Drawing.Size(456, 300)
        '
        'tabPrefs
        '
        Me.tabPrefs.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblScheme, Me.cboScheme, Me.picPreview, _
            Me.chkAutoOpenFolder, Me.chkXFrames, Me.chkShowFileName, Me.chkShowFileStats, Me.chkLimitFileStats, _
            Me.lblReferenceFps, Me.numReferenceFps1, Me.numReferenceFps2, Me.chkParseHeaderRow, Me.chkParseIgnoreErrors, _
            Me.lblParseTimeColumn, Me.numParseTimeColumn, Me.lblParseTimeScale, Me.txtParseTimeScale, _
            Me.lblParseStartEvent, Me.numParseStartEvent})
        Me.tabPrefs.Name = "tabPrefs"
        Me.tabPrefs.Text = "Preferences"
        '
        'colour scheme and its preview
        '
        Me.lblScheme.Location = New System.Drawing.Point(8, 10)
        Me.lblScheme.Size = New System.Drawing.Size(90, 20)
        Me.lblScheme.Text = "Color scheme:"
        Me.cboScheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScheme.Location = New System.Drawing.Point(100, 8)
        Me.cboScheme.Name = "cboScheme"
        Me.cboScheme.Size = New System.Drawing.Size(110, 21)
        Me.picPreview.Location = New System.Drawing.Point(228, 8)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(212, 90)
        '
        'display options
        '
        Me.chkAutoOpenFolder.Location = New System.Drawing.Point(8, 36)
        Me.chkAutoOpenFolder.Size = New System.Drawing.Size(215, 20)
        Me.chkXFrames.Location = New System.Drawing.Point(8, 58)
        Me.chkXFrames.Size = New System.Drawing.Size(215, 20)
        Me.chkShowFileName.Location = New System.Drawing.Point(8, 80)
        Me.chkShowFileName.Size = New System.Drawing.Size(215, 20)
        Me.chkShowFileStats.Location = New System.Drawing.Point(8, 106)
        Me.chkShowFileStats.Size = New System.Drawing.Size(215, 20)
        Me.chkLimitFileStats.Location = New System.Drawing.Point(228, 106)
        Me.chkLimitFileStats.Size = New System.Drawing.Size(212, 20)
        Me.lblReferenceFps.Location = New System.Drawing.Point(8, 134)
        Me.lblReferenceFps.Size = New System.Drawing.Size(215, 20)
        Me.numReferenceFps1.Location = New System.Drawing.Point(228, 132)
        Me.numReferenceFps1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numReferenceFps1.Size = New System.Drawing.Size(60, 20)
        Me.numReferenceFps2.Location = New System.Drawing.Point(296, 132)
        Me.numReferenceFps2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numReferenceFps2.Size = New System.Drawing.Size(60, 20)
        '
        'file parsing options
        '
        Me.chkParseHeaderRow.Location = New System.Drawing.Point(8, 166)
        Me.chkParseHeaderRow.Size = New System.Drawing.Size(215, 20)
        Me.chkParseIgnoreErrors.Location = New System.Drawing.Point(228, 166)
        Me.chkParseIgnoreErrors.Size = New System.Drawing.Size(212, 20)
        Me.lblParseTimeColumn.Location = New System.Drawing.Point(8, 194)
        Me.lblParseTimeColumn.Size = New System.Drawing.Size(215, 20)
        Me.numParseTimeColumn.Location = New System.Drawing.Point(228, 192)
        Me.numParseTimeColumn.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numParseTimeColumn.Size = New System.Drawing.Size(60, 20)
        Me.lblParseTimeScale.Location = New System.Drawing.Point(8, 220)
        Me.lblParseTimeScale.Size = New System.Drawing.Size(215, 20)
        Me.txtParseTimeScale.Location = New System.Drawing.Point(228, 218)
        Me.txtParseTimeScale.Size = New System.Drawing.Size(60, 20)
        Me.lblParseStartEvent.Location = New System.Drawing.Point(8, 246)
        Me.lblParseStartEvent.Size = New System.Drawing.Size(215, 20)
        Me.numParseStartEvent.Location = New System.Drawing.Point(228, 244)
        Me.numParseStartEvent.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.numParseStartEvent.Size = New System.Drawing.Size(80, 20)
        '
        'tabNote
        '
        Me.tabNote.Controls.Add(Me.chkShowFileNote)
        Me.tabNote.Controls.Add(Me.txtFileNote)
        Me.tabNote.Name = "tabNote"
        Me.tabNote.Text = "Text note"
        Me.chkShowFileNote.Location = New System.Drawing.Point(8, 8)
        Me.chkShowFileNote.Size = New System.Drawing.Size(430, 20)
        Me.txtFileNote.Location = New System.Drawing.Point(8, 34)
        Me.txtFileNote.Multiline = True
        Me.txtFileNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFileNote.AcceptsReturn = True
        Me.txtFileNote.Size = New System.Drawing.Size(432, 230)
        '
        'btnOK, btnCancel
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(308, 316)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(389, 316)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        '
        'frmPlotOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(472, 348)
        Me.Controls.Add(Me.tabOptions)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPlotOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.tabOptions.ResumeLayout(False)
        Me.tabPrefs.ResumeLayout(False)
        Me.tabPrefs.PerformLayout()
        Me.tabNote.ResumeLayout(False)
        Me.tabNote.PerformLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numReferenceFps1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numReferenceFps2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numParseTimeColumn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numParseStartEvent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
