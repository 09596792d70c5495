<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblDescr = New System.Windows.Forms.Label()
        Me.optExpExcelAll = New System.Windows.Forms.RadioButton()
        Me.optExpExcelSel = New System.Windows.Forms.RadioButton()
        Me.optExpAccessAll = New System.Windows.Forms.RadioButton()
        Me.optExpCsvSel = New System.Windows.Forms.RadioButton()
        Me.optExpCsvAll = New System.Windows.Forms.RadioButton()
        Me.optExpAccessSel = New System.Windows.Forms.RadioButton()
        Me.prgExport = New System.Windows.Forms.ProgressBar()
        Me.cmdExport = New System.Windows.Forms.Button()
        Me.cdlSaveCsv = New System.Windows.Forms.SaveFileDialog()
        Me.prcLoad = New System.Diagnostics.Process()
        Me.wrkLoad = New System.ComponentModel.BackgroundWorker()
        Me.tmrLoad = New System.Windows.Forms.Timer(Me.components)
        Me.lblRecords = New System.Windows.Forms.Label()
        Me.cdlSaveXls = New System.Windows.Forms.SaveFileDialog()
        Me.cdlSaveDb = New System.Windows.Forms.SaveFileDialog()
        Me.picTitle = New System.Windows.Forms.PictureBox()
        Me.picBottom = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.tmrDropTB = New System.Windows.Forms.Timer(Me.components)
        Me.wrkDropTB = New System.ComponentModel.BackgroundWorker()
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTitle.Font = New System.Drawing.Font("Open Sans Semibold", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(12, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(245, 41)
        Me.lblTitle.TabIndex = 2
        Me.lblTitle.Text = "Export contacts"
        '
        'lblDescr
        '
        Me.lblDescr.AutoSize = True
        Me.lblDescr.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblDescr.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescr.Location = New System.Drawing.Point(17, 54)
        Me.lblDescr.Name = "lblDescr"
        Me.lblDescr.Size = New System.Drawing.Size(234, 19)
        Me.lblDescr.TabIndex = 3
        Me.lblDescr.Text = "Select the type and format export" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'optExpExcelAll
        '
        Me.optExpExcelAll.AutoSize = True
        Me.optExpExcelAll.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExpExcelAll.Location = New System.Drawing.Point(88, 95)
        Me.optExpExcelAll.Name = "optExpExcelAll"
        Me.optExpExcelAll.Size = New System.Drawing.Size(257, 23)
        Me.optExpExcelAll.TabIndex = 4
        Me.optExpExcelAll.Text = "All contacts to Microsoft Excel file."
        Me.optExpExcelAll.UseVisualStyleBackColor = True
        '
        'optExpExcelSel
        '
        Me.optExpExcelSel.AutoSize = True
        Me.optExpExcelSel.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExpExcelSel.Location = New System.Drawing.Point(88, 120)
        Me.optExpExcelSel.Name = "optExpExcelSel"
        Me.optExpExcelSel.Size = New System.Drawing.Size(297, 23)
        Me.optExpExcelSel.TabIndex = 5
        Me.optExpExcelSel.Text = "Selected contacts to Microsoft Excel file."
        Me.optExpExcelSel.UseVisualStyleBackColor = True
        '
        'optExpAccessAll
        '
        Me.optExpAccessAll.AutoSize = True
        Me.optExpAccessAll.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExpAccessAll.Location = New System.Drawing.Point(88, 165)
        Me.optExpAccessAll.Name = "optExpAccessAll"
        Me.optExpAccessAll.Size = New System.Drawing.Size(268, 23)
        Me.optExpAccessAll.TabIndex = 6
        Me.optExpAccessAll.Text = "All contacts to Microsoft Access file."
        Me.optExpAccessAll.UseVisualStyleBackColor = True
        '
        'optExpCsvSel
        '
        Me.optExpCsvSel.AutoSize = True
        Me.optExpCsvSel.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExpCsvSel.Location = New System.Drawing.Point(88, 260)
        Me.optExpCsvSel.Name = "optExpCsvSel"
        Me.optExpCsvSel.Size = New System.Drawing.Size(221, 23)
        Me.optExpCsvSel.TabIndex = 9
        Me.optExpCsvSel.Text = "Selected contacts to CSV file."
        Me.optExpCsvSel.UseVisualStyleBackColor = True
        '
        'optExpCsvAll
        '
        Me.optExpCsvAll.AutoSize = True
        Me.optExpCsvAll.Checked = True
        Me.optExpCsvAll.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExpCsvAll.Location = New System.Drawing.Point(88, 235)
        Me.optExpCsvAll.Name = "optExpCsvAll"
        Me.optExpCsvAll.Size = New System.Drawing.Size(181, 23)
        Me.optExpCsvAll.TabIndex = 8
        Me.optExpCsvAll.TabStop = True
        Me.optExpCsvAll.Text = "All contacts to CSV file."
        Me.optExpCsvAll.UseVisualStyleBackColor = True
        '
        'optExpAccessSel
        '
        Me.optExpAccessSel.AutoSize = True
        Me.optExpAccessSel.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExpAccessSel.Location = New System.Drawing.Point(88, 190)
        Me.optExpAccessSel.Name = "optExpAccessSel"
        Me.optExpAccessSel.Size = New System.Drawing.Size(308, 23)
        Me.optExpAccessSel.TabIndex = 7
        Me.optExpAccessSel.Text = "Selected contacts to Microsoft Access file."
        Me.optExpAccessSel.UseVisualStyleBackColor = True
        '
        'prgExport
        '
        Me.prgExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgExport.Location = New System.Drawing.Point(131, 315)
        Me.prgExport.Name = "prgExport"
        Me.prgExport.Size = New System.Drawing.Size(184, 28)
        Me.prgExport.TabIndex = 12
        '
        'cmdExport
        '
        Me.cmdExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExport.Location = New System.Drawing.Point(321, 315)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(150, 28)
        Me.cmdExport.TabIndex = 13
        Me.cmdExport.Text = "Export contacts"
        Me.cmdExport.UseVisualStyleBackColor = True
        '
        'cdlSaveCsv
        '
        Me.cdlSaveCsv.DefaultExt = "*.csv"
        Me.cdlSaveCsv.Filter = "CSV Files (*.csv)|*.csv"
        '
        'prcLoad
        '
        Me.prcLoad.StartInfo.Domain = ""
        Me.prcLoad.StartInfo.LoadUserProfile = False
        Me.prcLoad.StartInfo.Password = Nothing
        Me.prcLoad.StartInfo.StandardErrorEncoding = Nothing
        Me.prcLoad.StartInfo.StandardOutputEncoding = Nothing
        Me.prcLoad.StartInfo.UserName = ""
        Me.prcLoad.SynchronizingObject = Me
        '
        'tmrLoad
        '
        Me.tmrLoad.Interval = 1000
        '
        'lblRecords
        '
        Me.lblRecords.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRecords.AutoSize = True
        Me.lblRecords.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblRecords.Location = New System.Drawing.Point(15, 319)
        Me.lblRecords.Name = "lblRecords"
        Me.lblRecords.Size = New System.Drawing.Size(85, 19)
        Me.lblRecords.TabIndex = 14
        Me.lblRecords.Text = "Exported: 0"
        '
        'cdlSaveXls
        '
        Me.cdlSaveXls.DefaultExt = "*.xlsx"
        Me.cdlSaveXls.Filter = "Excel Files (*.xlsx)|*.xlsx"
        '
        'cdlSaveDb
        '
        Me.cdlSaveDb.DefaultExt = "*.mdb"
        Me.cdlSaveDb.Filter = "Excel Files (*.mdb)|*.mdb"
        '
        'picTitle
        '
        Me.picTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.picTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.picTitle.Location = New System.Drawing.Point(0, 0)
        Me.picTitle.Name = "picTitle"
        Me.picTitle.Size = New System.Drawing.Size(482, 81)
        Me.picTitle.TabIndex = 0
        Me.picTitle.TabStop = False
        '
        'picBottom
        '
        Me.picBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.picBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picBottom.Location = New System.Drawing.Point(0, 303)
        Me.picBottom.Name = "picBottom"
        Me.picBottom.Size = New System.Drawing.Size(482, 50)
        Me.picBottom.TabIndex = 11
        Me.picBottom.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = My.Resources.Resources.xlsx_064
        Me.PictureBox1.Location = New System.Drawing.Point(18, 87)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Image = My.Resources.Resources.acc_064
        Me.PictureBox2.Location = New System.Drawing.Point(18, 157)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox2.TabIndex = 16
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox3.Image = My.Resources.Resources.csv_064
        Me.PictureBox3.Location = New System.Drawing.Point(18, 227)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox3.TabIndex = 17
        Me.PictureBox3.TabStop = False
        '
        'tmrDropTB
        '
        Me.tmrDropTB.Interval = 300
        '
        'fMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.ClientSize = New System.Drawing.Size(482, 353)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblRecords)
        Me.Controls.Add(Me.cmdExport)
        Me.Controls.Add(Me.prgExport)
        Me.Controls.Add(Me.optExpCsvSel)
        Me.Controls.Add(Me.optExpCsvAll)
        Me.Controls.Add(Me.optExpAccessSel)
        Me.Controls.Add(Me.optExpAccessAll)
        Me.Controls.Add(Me.optExpExcelSel)
        Me.Controls.Add(Me.optExpExcelAll)
        Me.Controls.Add(Me.lblDescr)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.picTitle)
        Me.Controls.Add(Me.picBottom)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(500, 400)
        Me.Name = "fMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export Mailing List Studio contacts"
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picTitle As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblDescr As System.Windows.Forms.Label
    Friend WithEvents optExpExcelAll As System.Windows.Forms.RadioButton
    Friend WithEvents optExpExcelSel As System.Windows.Forms.RadioButton
    Friend WithEvents optExpAccessAll As System.Windows.Forms.RadioButton
    Friend WithEvents optExpCsvSel As System.Windows.Forms.RadioButton
    Friend WithEvents optExpCsvAll As System.Windows.Forms.RadioButton
    Friend WithEvents optExpAccessSel As System.Windows.Forms.RadioButton
    Friend WithEvents picBottom As System.Windows.Forms.PictureBox
    Friend WithEvents prgExport As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdExport As System.Windows.Forms.Button
    Friend WithEvents cdlSaveCsv As System.Windows.Forms.SaveFileDialog
    Friend WithEvents prcLoad As System.Diagnostics.Process
    Friend WithEvents wrkLoad As System.ComponentModel.BackgroundWorker
    Friend WithEvents tmrLoad As System.Windows.Forms.Timer
    Friend WithEvents lblRecords As System.Windows.Forms.Label
    Friend WithEvents cdlSaveXls As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cdlSaveDb As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tmrDropTB As System.Windows.Forms.Timer
    Friend WithEvents wrkDropTB As System.ComponentModel.BackgroundWorker

End Class
