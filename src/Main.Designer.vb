<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.lblRecords = New System.Windows.Forms.Label()
        Me.pbDownEn = New System.Windows.Forms.PictureBox()
        Me.pbDownDis = New System.Windows.Forms.PictureBox()
        Me.lblRemaining = New System.Windows.Forms.Label()
        Me.listDownloads = New System.Windows.Forms.ListBox()
        Me.pbLogo = New System.Windows.Forms.PictureBox()
        Me.export_csv = New System.Windows.Forms.Button()
        Me.export_xls = New System.Windows.Forms.Button()
        Me.pbClearEn = New System.Windows.Forms.PictureBox()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.openCSV = New System.Windows.Forms.Button()
        Me.openXLS = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.downProgress = New System.Windows.Forms.ProgressBar()
        Me.pDownload = New System.Windows.Forms.Panel()
        Me.cmdShowArchived = New System.Windows.Forms.Button()
        Me.pbClearDis = New System.Windows.Forms.PictureBox()
        Me.cbRange = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        CType(Me.pbDownEn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbDownDis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbClearEn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pDownload.SuspendLayout()
        CType(Me.pbClearDis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblRecords
        '
        Me.lblRecords.AutoSize = True
        Me.lblRecords.Font = New System.Drawing.Font("Corbel", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecords.Location = New System.Drawing.Point(10, 7)
        Me.lblRecords.Name = "lblRecords"
        Me.lblRecords.Size = New System.Drawing.Size(452, 21)
        Me.lblRecords.TabIndex = 2
        Me.lblRecords.Text = "Your MemoryPAT currently has 2000 tests stored in memory."
        '
        'pbDownEn
        '
        Me.pbDownEn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbDownEn.Image = CType(resources.GetObject("pbDownEn.Image"), System.Drawing.Image)
        Me.pbDownEn.Location = New System.Drawing.Point(486, 143)
        Me.pbDownEn.Name = "pbDownEn"
        Me.pbDownEn.Size = New System.Drawing.Size(88, 88)
        Me.pbDownEn.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbDownEn.TabIndex = 6
        Me.pbDownEn.TabStop = False
        '
        'pbDownDis
        '
        Me.pbDownDis.Image = CType(resources.GetObject("pbDownDis.Image"), System.Drawing.Image)
        Me.pbDownDis.Location = New System.Drawing.Point(486, 143)
        Me.pbDownDis.Name = "pbDownDis"
        Me.pbDownDis.Size = New System.Drawing.Size(88, 88)
        Me.pbDownDis.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbDownDis.TabIndex = 7
        Me.pbDownDis.TabStop = False
        Me.pbDownDis.Visible = False
        '
        'lblRemaining
        '
        Me.lblRemaining.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRemaining.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemaining.Location = New System.Drawing.Point(203, 76)
        Me.lblRemaining.Name = "lblRemaining"
        Me.lblRemaining.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRemaining.Size = New System.Drawing.Size(235, 20)
        Me.lblRemaining.TabIndex = 8
        Me.lblRemaining.Text = "XXXXX seconds remaining"
        Me.lblRemaining.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'listDownloads
        '
        Me.listDownloads.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listDownloads.FormattingEnabled = True
        Me.listDownloads.Location = New System.Drawing.Point(15, 273)
        Me.listDownloads.Name = "listDownloads"
        Me.listDownloads.Size = New System.Drawing.Size(348, 147)
        Me.listDownloads.TabIndex = 9
        '
        'pbLogo
        '
        Me.pbLogo.Image = CType(resources.GetObject("pbLogo.Image"), System.Drawing.Image)
        Me.pbLogo.Location = New System.Drawing.Point(486, 7)
        Me.pbLogo.Name = "pbLogo"
        Me.pbLogo.Size = New System.Drawing.Size(186, 103)
        Me.pbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbLogo.TabIndex = 11
        Me.pbLogo.TabStop = False
        '
        'export_csv
        '
        Me.export_csv.Font = New System.Drawing.Font("Corbel", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.export_csv.Location = New System.Drawing.Point(380, 273)
        Me.export_csv.Name = "export_csv"
        Me.export_csv.Size = New System.Drawing.Size(135, 110)
        Me.export_csv.TabIndex = 14
        Me.export_csv.Text = "Export to CSV"
        Me.export_csv.UseVisualStyleBackColor = True
        '
        'export_xls
        '
        Me.export_xls.Font = New System.Drawing.Font("Corbel", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.export_xls.Location = New System.Drawing.Point(537, 273)
        Me.export_xls.Name = "export_xls"
        Me.export_xls.Size = New System.Drawing.Size(135, 110)
        Me.export_xls.TabIndex = 15
        Me.export_xls.Text = "Export to XLSX          Requires Excel"
        Me.export_xls.UseVisualStyleBackColor = True
        '
        'pbClearEn
        '
        Me.pbClearEn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbClearEn.Image = CType(resources.GetObject("pbClearEn.Image"), System.Drawing.Image)
        Me.pbClearEn.Location = New System.Drawing.Point(584, 143)
        Me.pbClearEn.Name = "pbClearEn"
        Me.pbClearEn.Size = New System.Drawing.Size(88, 88)
        Me.pbClearEn.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbClearEn.TabIndex = 16
        Me.pbClearEn.TabStop = False
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Corbel", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(11, 45)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(452, 177)
        Me.lblInfo.TabIndex = 17
        Me.lblInfo.Text = resources.GetString("lblInfo.Text")
        '
        'openCSV
        '
        Me.openCSV.Font = New System.Drawing.Font("Corbel", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.openCSV.Location = New System.Drawing.Point(380, 395)
        Me.openCSV.Name = "openCSV"
        Me.openCSV.Size = New System.Drawing.Size(135, 25)
        Me.openCSV.TabIndex = 18
        Me.openCSV.Text = "Open CSV folder"
        Me.openCSV.UseVisualStyleBackColor = True
        '
        'openXLS
        '
        Me.openXLS.Font = New System.Drawing.Font("Corbel", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.openXLS.Location = New System.Drawing.Point(537, 395)
        Me.openXLS.Name = "openXLS"
        Me.openXLS.Size = New System.Drawing.Size(135, 25)
        Me.openXLS.TabIndex = 19
        Me.openXLS.Text = "Open XLS folder"
        Me.openXLS.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Corbel", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(481, 234)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 22)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Download"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Corbel", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(584, 234)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 22)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Erase"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'downProgress
        '
        Me.downProgress.Location = New System.Drawing.Point(3, 47)
        Me.downProgress.Name = "downProgress"
        Me.downProgress.Size = New System.Drawing.Size(435, 26)
        Me.downProgress.TabIndex = 6
        '
        'pDownload
        '
        Me.pDownload.Controls.Add(Me.lblRemaining)
        Me.pDownload.Controls.Add(Me.downProgress)
        Me.pDownload.Location = New System.Drawing.Point(15, 96)
        Me.pDownload.Name = "pDownload"
        Me.pDownload.Size = New System.Drawing.Size(465, 126)
        Me.pDownload.TabIndex = 24
        Me.pDownload.Visible = False
        '
        'cmdShowArchived
        '
        Me.cmdShowArchived.Location = New System.Drawing.Point(18, 228)
        Me.cmdShowArchived.Name = "cmdShowArchived"
        Me.cmdShowArchived.Size = New System.Drawing.Size(435, 28)
        Me.cmdShowArchived.TabIndex = 25
        Me.cmdShowArchived.Text = "Show previously downloaded data"
        Me.cmdShowArchived.UseVisualStyleBackColor = True
        '
        'pbClearDis
        '
        Me.pbClearDis.Cursor = System.Windows.Forms.Cursors.Default
        Me.pbClearDis.Image = CType(resources.GetObject("pbClearDis.Image"), System.Drawing.Image)
        Me.pbClearDis.Location = New System.Drawing.Point(584, 143)
        Me.pbClearDis.Name = "pbClearDis"
        Me.pbClearDis.Size = New System.Drawing.Size(88, 88)
        Me.pbClearDis.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbClearDis.TabIndex = 26
        Me.pbClearDis.TabStop = False
        '
        'cbRange
        '
        Me.cbRange.FormattingEnabled = True
        Me.cbRange.Location = New System.Drawing.Point(606, 114)
        Me.cbRange.Name = "cbRange"
        Me.cbRange.Size = New System.Drawing.Size(65, 21)
        Me.cbRange.TabIndex = 27
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Corbel", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(483, 116)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(117, 21)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Start download at:"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(684, 437)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbRange)
        Me.Controls.Add(Me.cmdShowArchived)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblRecords)
        Me.Controls.Add(Me.openXLS)
        Me.Controls.Add(Me.openCSV)
        Me.Controls.Add(Me.export_xls)
        Me.Controls.Add(Me.export_csv)
        Me.Controls.Add(Me.pbLogo)
        Me.Controls.Add(Me.listDownloads)
        Me.Controls.Add(Me.pbDownDis)
        Me.Controls.Add(Me.pbDownEn)
        Me.Controls.Add(Me.pbClearDis)
        Me.Controls.Add(Me.pbClearEn)
        Me.Controls.Add(Me.pDownload)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Main"
        Me.Text = "MemoryPAT Software"
        CType(Me.pbDownEn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbDownDis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbClearEn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pDownload.ResumeLayout(False)
        CType(Me.pbClearDis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRecords As System.Windows.Forms.Label
    Friend WithEvents pbDownEn As System.Windows.Forms.PictureBox
    Friend WithEvents pbDownDis As System.Windows.Forms.PictureBox
    Friend WithEvents lblRemaining As System.Windows.Forms.Label
    Friend WithEvents listDownloads As System.Windows.Forms.ListBox
    Friend WithEvents pbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents export_csv As System.Windows.Forms.Button
    Friend WithEvents export_xls As System.Windows.Forms.Button
    Friend WithEvents pbClearEn As System.Windows.Forms.PictureBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents openCSV As System.Windows.Forms.Button
    Friend WithEvents openXLS As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents downProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents pDownload As System.Windows.Forms.Panel
    Friend WithEvents cmdShowArchived As System.Windows.Forms.Button
    Friend WithEvents pbClearDis As System.Windows.Forms.PictureBox
    Friend WithEvents cbRange As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

End Class
