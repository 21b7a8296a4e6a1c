<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExpDDT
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExpDDT))
        Me.C_Esporta = New System.Windows.Forms.Button()
        Me.txtDataDa = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDataA = New System.Windows.Forms.DateTimePicker()
        Me.cmbCliente = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkUploadFtp = New System.Windows.Forms.CheckBox()
        Me.txtPathFtp = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbMese = New System.Windows.Forms.ComboBox()
        Me.txtDalNumero = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtAlNumero = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtAnno = New System.Windows.Forms.TextBox()
        Me.cmdCerca = New System.Windows.Forms.Button()
        Me.rbDDTdaExp = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pctPulisciDate = New System.Windows.Forms.PictureBox()
        Me.lstDDT = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.rbDDTTutti = New System.Windows.Forms.RadioButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsLblFase = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsPb1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.cmdChkAll = New System.Windows.Forms.Button()
        Me.cmdChkDeselAll = New System.Windows.Forms.Button()
        Me.imgFtp = New System.Windows.Forms.PictureBox()
        Me.lblConnFtp = New System.Windows.Forms.Label()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctPulisciDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.imgFtp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C_Esporta
        '
        Me.C_Esporta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.C_Esporta.Image = CType(resources.GetObject("C_Esporta.Image"), System.Drawing.Image)
        Me.C_Esporta.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.C_Esporta.Location = New System.Drawing.Point(510, 363)
        Me.C_Esporta.Name = "C_Esporta"
        Me.C_Esporta.Size = New System.Drawing.Size(84, 65)
        Me.C_Esporta.TabIndex = 0
        Me.C_Esporta.Text = "Esporta"
        Me.C_Esporta.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.C_Esporta.UseVisualStyleBackColor = True
        '
        'txtDataDa
        '
        Me.txtDataDa.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDataDa.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDataDa.Location = New System.Drawing.Point(318, 27)
        Me.txtDataDa.Name = "txtDataDa"
        Me.txtDataDa.Size = New System.Drawing.Size(106, 20)
        Me.txtDataDa.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(315, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Dal giorno"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(427, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Al giorno"
        '
        'txtDataA
        '
        Me.txtDataA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDataA.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDataA.Location = New System.Drawing.Point(429, 28)
        Me.txtDataA.Name = "txtDataA"
        Me.txtDataA.Size = New System.Drawing.Size(108, 20)
        Me.txtDataA.TabIndex = 3
        '
        'cmbCliente
        '
        Me.cmbCliente.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCliente.FormattingEnabled = True
        Me.cmbCliente.Location = New System.Drawing.Point(11, 71)
        Me.cmbCliente.Name = "cmbCliente"
        Me.cmbCliente.Size = New System.Drawing.Size(278, 21)
        Me.cmbCliente.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Cliente"
        '
        'chkUploadFtp
        '
        Me.chkUploadFtp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUploadFtp.AutoSize = True
        Me.chkUploadFtp.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkUploadFtp.Checked = True
        Me.chkUploadFtp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUploadFtp.Location = New System.Drawing.Point(342, 385)
        Me.chkUploadFtp.Name = "chkUploadFtp"
        Me.chkUploadFtp.Size = New System.Drawing.Size(162, 17)
        Me.chkUploadFtp.TabIndex = 7
        Me.chkUploadFtp.Text = "Upload FTP - Cartella remota"
        Me.chkUploadFtp.UseVisualStyleBackColor = True
        Me.chkUploadFtp.Visible = False
        '
        'txtPathFtp
        '
        Me.txtPathFtp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtPathFtp.Location = New System.Drawing.Point(12, 408)
        Me.txtPathFtp.Name = "txtPathFtp"
        Me.txtPathFtp.Size = New System.Drawing.Size(492, 20)
        Me.txtPathFtp.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(76, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Mese"
        '
        'cmbMese
        '
        Me.cmbMese.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMese.FormattingEnabled = True
        Me.cmbMese.Items.AddRange(New Object() {"", "Gennaio", "Febbraio", "Marzo", "Aprile", "Maggio", "Giugno", "Luglio", "Agosto", "Settembre", "Ottobre", "Novembre", "Dicembre"})
        Me.cmbMese.Location = New System.Drawing.Point(79, 27)
        Me.cmbMese.Name = "cmbMese"
        Me.cmbMese.Size = New System.Drawing.Size(210, 21)
        Me.cmbMese.TabIndex = 11
        '
        'txtDalNumero
        '
        Me.txtDalNumero.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDalNumero.Location = New System.Drawing.Point(318, 71)
        Me.txtDalNumero.Name = "txtDalNumero"
        Me.txtDalNumero.Size = New System.Drawing.Size(106, 20)
        Me.txtDalNumero.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(318, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Dal Num.Reg."
        '
        'txtAlNumero
        '
        Me.txtAlNumero.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAlNumero.Location = New System.Drawing.Point(430, 71)
        Me.txtAlNumero.Name = "txtAlNumero"
        Me.txtAlNumero.Size = New System.Drawing.Size(108, 20)
        Me.txtAlNumero.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(427, 55)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Al Num.Reg."
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Anno"
        '
        'txtAnno
        '
        Me.txtAnno.Location = New System.Drawing.Point(12, 27)
        Me.txtAnno.Name = "txtAnno"
        Me.txtAnno.Size = New System.Drawing.Size(62, 20)
        Me.txtAnno.TabIndex = 16
        '
        'cmdCerca
        '
        Me.cmdCerca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCerca.Image = CType(resources.GetObject("cmdCerca.Image"), System.Drawing.Image)
        Me.cmdCerca.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCerca.Location = New System.Drawing.Point(599, 63)
        Me.cmdCerca.Name = "cmdCerca"
        Me.cmdCerca.Size = New System.Drawing.Size(84, 65)
        Me.cmdCerca.TabIndex = 18
        Me.cmdCerca.Text = "Cerca"
        Me.cmdCerca.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCerca.UseVisualStyleBackColor = True
        '
        'rbDDTdaExp
        '
        Me.rbDDTdaExp.AutoSize = True
        Me.rbDDTdaExp.Checked = True
        Me.rbDDTdaExp.Location = New System.Drawing.Point(24, 12)
        Me.rbDDTdaExp.Name = "rbDDTdaExp"
        Me.rbDDTdaExp.Size = New System.Drawing.Size(146, 17)
        Me.rbDDTdaExp.TabIndex = 19
        Me.rbDDTdaExp.TabStop = True
        Me.rbDDTdaExp.Text = "DDT ancora da esportare"
        Me.rbDDTdaExp.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.pctPulisciDate)
        Me.GroupBox1.Controls.Add(Me.txtAnno)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtAlNumero)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtDalNumero)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cmbMese)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cmbCliente)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtDataA)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtDataDa)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(582, 101)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.ImageLocation = ""
        Me.PictureBox2.Location = New System.Drawing.Point(543, 71)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(17, 20)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox2.TabIndex = 20
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.ImageLocation = ""
        Me.PictureBox1.Location = New System.Drawing.Point(295, 71)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(17, 20)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'pctPulisciDate
        '
        Me.pctPulisciDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pctPulisciDate.Image = CType(resources.GetObject("pctPulisciDate.Image"), System.Drawing.Image)
        Me.pctPulisciDate.ImageLocation = ""
        Me.pctPulisciDate.Location = New System.Drawing.Point(543, 27)
        Me.pctPulisciDate.Name = "pctPulisciDate"
        Me.pctPulisciDate.Size = New System.Drawing.Size(17, 20)
        Me.pctPulisciDate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctPulisciDate.TabIndex = 18
        Me.pctPulisciDate.TabStop = False
        '
        'lstDDT
        '
        Me.lstDDT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstDDT.CheckBoxes = True
        Me.lstDDT.HideSelection = False
        Me.lstDDT.Location = New System.Drawing.Point(12, 142)
        Me.lstDDT.Name = "lstDDT"
        Me.lstDDT.Size = New System.Drawing.Size(581, 215)
        Me.lstDDT.SmallImageList = Me.ImageList1
        Me.lstDDT.TabIndex = 21
        Me.lstDDT.UseCompatibleStateImageBehavior = False
        Me.lstDDT.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Checkmark_16.png")
        Me.ImageList1.Images.SetKeyName(1, "Checkmark2_16_green.png")
        Me.ImageList1.Images.SetKeyName(2, "Delete_16_red.png")
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(597, 363)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 65)
        Me.Button1.TabIndex = 22
        Me.Button1.Text = "Fatto"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = True
        '
        'rbDDTTutti
        '
        Me.rbDDTTutti.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbDDTTutti.AutoSize = True
        Me.rbDDTTutti.Location = New System.Drawing.Point(330, 12)
        Me.rbDDTTutti.Name = "rbDDTTutti"
        Me.rbDDTTutti.Size = New System.Drawing.Size(141, 17)
        Me.rbDDTTutti.TabIndex = 23
        Me.rbDDTTutti.Text = "anche DDT già esportati"
        Me.rbDDTTutti.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLblFase, Me.tsPb1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 437)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(695, 22)
        Me.StatusStrip1.TabIndex = 26
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsLblFase
        '
        Me.tsLblFase.Name = "tsLblFase"
        Me.tsLblFase.Size = New System.Drawing.Size(478, 17)
        Me.tsLblFase.Spring = True
        Me.tsLblFase.Text = "..."
        Me.tsLblFase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsPb1
        '
        Me.tsPb1.Name = "tsPb1"
        Me.tsPb1.Size = New System.Drawing.Size(200, 16)
        '
        'cmdChkAll
        '
        Me.cmdChkAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdChkAll.Image = CType(resources.GetObject("cmdChkAll.Image"), System.Drawing.Image)
        Me.cmdChkAll.Location = New System.Drawing.Point(599, 142)
        Me.cmdChkAll.Name = "cmdChkAll"
        Me.cmdChkAll.Size = New System.Drawing.Size(84, 51)
        Me.cmdChkAll.TabIndex = 27
        Me.cmdChkAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdChkAll.UseVisualStyleBackColor = True
        '
        'cmdChkDeselAll
        '
        Me.cmdChkDeselAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdChkDeselAll.Image = CType(resources.GetObject("cmdChkDeselAll.Image"), System.Drawing.Image)
        Me.cmdChkDeselAll.Location = New System.Drawing.Point(599, 199)
        Me.cmdChkDeselAll.Name = "cmdChkDeselAll"
        Me.cmdChkDeselAll.Size = New System.Drawing.Size(84, 51)
        Me.cmdChkDeselAll.TabIndex = 28
        Me.cmdChkDeselAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdChkDeselAll.UseVisualStyleBackColor = True
        '
        'imgFtp
        '
        Me.imgFtp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.imgFtp.Image = CType(resources.GetObject("imgFtp.Image"), System.Drawing.Image)
        Me.imgFtp.Location = New System.Drawing.Point(12, 369)
        Me.imgFtp.Name = "imgFtp"
        Me.imgFtp.Size = New System.Drawing.Size(41, 33)
        Me.imgFtp.TabIndex = 29
        Me.imgFtp.TabStop = False
        '
        'lblConnFtp
        '
        Me.lblConnFtp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblConnFtp.AutoSize = True
        Me.lblConnFtp.Location = New System.Drawing.Point(59, 369)
        Me.lblConnFtp.Name = "lblConnFtp"
        Me.lblConnFtp.Size = New System.Drawing.Size(118, 13)
        Me.lblConnFtp.TabIndex = 30
        Me.lblConnFtp.Text = "Stato connessione FTP"
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "Connected Filled-32_gray.png")
        Me.ImageList2.Images.SetKeyName(1, "Connected Filled-32_yell.png")
        Me.ImageList2.Images.SetKeyName(2, "Connected Filled-32_green.png")
        Me.ImageList2.Images.SetKeyName(3, "Connected Filled-32_red.png")
        '
        'frmExpDDT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(695, 459)
        Me.Controls.Add(Me.lblConnFtp)
        Me.Controls.Add(Me.imgFtp)
        Me.Controls.Add(Me.cmdChkDeselAll)
        Me.Controls.Add(Me.cmdChkAll)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.rbDDTTutti)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lstDDT)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.rbDDTdaExp)
        Me.Controls.Add(Me.cmdCerca)
        Me.Controls.Add(Me.txtPathFtp)
        Me.Controls.Add(Me.chkUploadFtp)
        Me.Controls.Add(Me.C_Esporta)
        Me.Name = "frmExpDDT"
        Me.Text = "Esportazione DDT di vendita"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctPulisciDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.imgFtp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C_Esporta As Button
    Friend WithEvents txtDataDa As DateTimePicker
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtDataA As DateTimePicker
    Friend WithEvents cmbCliente As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents chkUploadFtp As CheckBox
    Friend WithEvents txtPathFtp As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cmbMese As ComboBox
    Friend WithEvents txtDalNumero As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtAlNumero As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txtAnno As TextBox
    Friend WithEvents cmdCerca As Button
    Friend WithEvents rbDDTdaExp As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lstDDT As ListView
    Friend WithEvents pctPulisciDate As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Button1 As Button
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents rbDDTTutti As RadioButton
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents tsLblFase As ToolStripStatusLabel
    Friend WithEvents tsPb1 As ToolStripProgressBar
    Friend WithEvents cmdChkAll As Button
    Friend WithEvents cmdChkDeselAll As Button
    Friend WithEvents imgFtp As PictureBox
    Friend WithEvents lblConnFtp As Label
    Friend WithEvents ImageList2 As ImageList
End Class
