Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.lblFr = New System.Windows.Forms.Label()
        Me.tunNum = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.PictureBox()
        Me.btnMinimize = New System.Windows.Forms.PictureBox()
        Me.ImageBands = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageMemBand = New System.Windows.Forms.ImageList(Me.components)
        Me.ctrMem = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblPTT = New System.Windows.Forms.Label()
        Me.pbBE = New System.Windows.Forms.PictureBox()
        Me.pbBA = New System.Windows.Forms.PictureBox()
        Me.pbBD = New System.Windows.Forms.PictureBox()
        Me.pbBC = New System.Windows.Forms.PictureBox()
        Me.pbBB = New System.Windows.Forms.PictureBox()
        Me.pbBF = New System.Windows.Forms.PictureBox()
        Me.ImageKnob = New System.Windows.Forms.ImageList(Me.components)
        Me.ctrKnob = New System.Windows.Forms.PictureBox()
        Me.btnAbout = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.TmrFrm4 = New System.Windows.Forms.Timer(Me.components)
        Me.pbBandC = New System.Windows.Forms.PictureBox()
        Me.pbBandD = New System.Windows.Forms.PictureBox()
        Me.pbBandE = New System.Windows.Forms.PictureBox()
        Me.pbBandByPass = New System.Windows.Forms.PictureBox()
        Me.pbMem1 = New System.Windows.Forms.PictureBox()
        Me.pbMem2 = New System.Windows.Forms.PictureBox()
        Me.pbMem3 = New System.Windows.Forms.PictureBox()
        Me.pbMem4 = New System.Windows.Forms.PictureBox()
        Me.pbMem5 = New System.Windows.Forms.PictureBox()
        Me.pbStep10 = New System.Windows.Forms.PictureBox()
        Me.pbStep5 = New System.Windows.Forms.PictureBox()
        Me.pbStep2 = New System.Windows.Forms.PictureBox()
        Me.pbStep1 = New System.Windows.Forms.PictureBox()
        Me.pbBandB = New System.Windows.Forms.PictureBox()
        Me.pbBandA = New System.Windows.Forms.PictureBox()
        Me.pbBandF = New System.Windows.Forms.PictureBox()
        Me.pbAtt0 = New System.Windows.Forms.PictureBox()
        Me.pbAtt6 = New System.Windows.Forms.PictureBox()
        Me.pbAtt18 = New System.Windows.Forms.PictureBox()
        Me.pbAtt12 = New System.Windows.Forms.PictureBox()
        Me.pbAnt1 = New System.Windows.Forms.PictureBox()
        Me.pbAnt2 = New System.Windows.Forms.PictureBox()
        Me.pbPreAmpl = New System.Windows.Forms.PictureBox()
        Me.pbLedBand = New System.Windows.Forms.PictureBox()
        Me.pbLedAtt = New System.Windows.Forms.PictureBox()
        Me.pbLedAnt = New System.Windows.Forms.PictureBox()
        Me.pbLedAmp = New System.Windows.Forms.PictureBox()
        Me.pbRecall = New System.Windows.Forms.PictureBox()
        Me.pbStore = New System.Windows.Forms.PictureBox()
        Me.pbClear = New System.Windows.Forms.PictureBox()
        Me.mnContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetFrequencyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.I2CSlavesAddressesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteTablesIntoHwToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnClient = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnCATcmd = New System.Windows.Forms.ToolStripMenuItem()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.TmrInitialLayout = New System.Windows.Forms.Timer(Me.components)
        Me.pbLegend = New System.Windows.Forms.PictureBox()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnMinimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctrMem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.pbBE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctrKnob, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAbout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBandC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBandD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBandE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBandByPass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbStep10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbStep5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbStep2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbStep1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBandB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBandA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBandF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAtt0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAtt6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAtt18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAtt12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAnt1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAnt2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbPreAmpl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLedBand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLedAtt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLedAnt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLedAmp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbRecall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbStore, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbClear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnContext.SuspendLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFr
        '
        Me.lblFr.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFr.Location = New System.Drawing.Point(379, 12)
        Me.lblFr.Name = "lblFr"
        Me.lblFr.Size = New System.Drawing.Size(89, 19)
        Me.lblFr.TabIndex = 38
        Me.lblFr.Text = "Tune"
        Me.lblFr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblFr.Visible = False
        '
        'tunNum
        '
        Me.tunNum.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tunNum.Location = New System.Drawing.Point(334, 12)
        Me.tunNum.Name = "tunNum"
        Me.tunNum.Size = New System.Drawing.Size(45, 19)
        Me.tunNum.TabIndex = 39
        Me.tunNum.Text = "0"
        Me.tunNum.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tunNum.Visible = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.BackgroundImage = My.Resources.Resources.Boton_X_OVER
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClose.Location = New System.Drawing.Point(736, 3)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(34, 26)
        Me.btnClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btnClose.TabIndex = 40
        Me.btnClose.TabStop = False
        '
        'btnMinimize
        '
        Me.btnMinimize.BackColor = System.Drawing.Color.Transparent
        Me.btnMinimize.BackgroundImage = CType(resources.GetObject("btnMinimize.BackgroundImage"), System.Drawing.Image)
        Me.btnMinimize.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnMinimize.Location = New System.Drawing.Point(699, 4)
        Me.btnMinimize.Margin = New System.Windows.Forms.Padding(0)
        Me.btnMinimize.Name = "btnMinimize"
        Me.btnMinimize.Size = New System.Drawing.Size(34, 26)
        Me.btnMinimize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btnMinimize.TabIndex = 41
        Me.btnMinimize.TabStop = False
        '
        'ImageBands
        '
        Me.ImageBands.ImageStream = CType(resources.GetObject("ImageBands.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageBands.TransparentColor = System.Drawing.Color.White
        Me.ImageBands.Images.SetKeyName(0, "Boton_COMUN_OFF.png")
        Me.ImageBands.Images.SetKeyName(1, "Boton_COMUN_ON.png")
        '
        'ImageMemBand
        '
        Me.ImageMemBand.ImageStream = CType(resources.GetObject("ImageMemBand.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageMemBand.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageMemBand.Images.SetKeyName(0, "LED-MEM-OFF.png")
        Me.ImageMemBand.Images.SetKeyName(1, "LED-MEM-ON.png")
        '
        'ctrMem
        '
        Me.ctrMem.BackgroundImage = CType(resources.GetObject("ctrMem.BackgroundImage"), System.Drawing.Image)
        Me.ctrMem.Location = New System.Drawing.Point(372, 247)
        Me.ctrMem.Name = "ctrMem"
        Me.ctrMem.Size = New System.Drawing.Size(22, 16)
        Me.ctrMem.TabIndex = 45
        Me.ctrMem.TabStop = False
        Me.ctrMem.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.BackgroundImage = My.Resources.Resources.MapaMundi
        Me.Panel1.Controls.Add(Me.lblPTT)
        Me.Panel1.Controls.Add(Me.pbBE)
        Me.Panel1.Controls.Add(Me.pbBA)
        Me.Panel1.Controls.Add(Me.pbBD)
        Me.Panel1.Controls.Add(Me.pbBC)
        Me.Panel1.Controls.Add(Me.pbBB)
        Me.Panel1.Controls.Add(Me.pbBF)
        Me.Panel1.Location = New System.Drawing.Point(24, 17)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(733, 196)
        Me.Panel1.TabIndex = 47
        '
        'lblPTT
        '
        Me.lblPTT.AutoSize = True
        Me.lblPTT.Font = New System.Drawing.Font("Arial", 72.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPTT.ForeColor = System.Drawing.Color.Red
        Me.lblPTT.Location = New System.Drawing.Point(129, 24)
        Me.lblPTT.Name = "lblPTT"
        Me.lblPTT.Size = New System.Drawing.Size(377, 111)
        Me.lblPTT.TabIndex = 49
        Me.lblPTT.Text = "ON AIR"
        Me.lblPTT.Visible = False
        '
        'pbBE
        '
        Me.pbBE.BackColor = System.Drawing.Color.Transparent
        Me.pbBE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBE.Location = New System.Drawing.Point(11, 148)
        Me.pbBE.Name = "pbBE"
        Me.pbBE.Size = New System.Drawing.Size(74, 20)
        Me.pbBE.TabIndex = 54
        Me.pbBE.TabStop = False
        '
        'pbBA
        '
        Me.pbBA.BackColor = System.Drawing.Color.Transparent
        Me.pbBA.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBA.Location = New System.Drawing.Point(11, 13)
        Me.pbBA.Name = "pbBA"
        Me.pbBA.Size = New System.Drawing.Size(74, 20)
        Me.pbBA.TabIndex = 50
        Me.pbBA.TabStop = False
        '
        'pbBD
        '
        Me.pbBD.BackColor = System.Drawing.Color.Transparent
        Me.pbBD.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBD.Location = New System.Drawing.Point(11, 115)
        Me.pbBD.Name = "pbBD"
        Me.pbBD.Size = New System.Drawing.Size(74, 20)
        Me.pbBD.TabIndex = 53
        Me.pbBD.TabStop = False
        '
        'pbBC
        '
        Me.pbBC.BackColor = System.Drawing.Color.Transparent
        Me.pbBC.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBC.Location = New System.Drawing.Point(11, 81)
        Me.pbBC.Name = "pbBC"
        Me.pbBC.Size = New System.Drawing.Size(74, 20)
        Me.pbBC.TabIndex = 52
        Me.pbBC.TabStop = False
        '
        'pbBB
        '
        Me.pbBB.BackColor = System.Drawing.Color.Transparent
        Me.pbBB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBB.Location = New System.Drawing.Point(11, 46)
        Me.pbBB.Name = "pbBB"
        Me.pbBB.Size = New System.Drawing.Size(74, 20)
        Me.pbBB.TabIndex = 51
        Me.pbBB.TabStop = False
        '
        'pbBF
        '
        Me.pbBF.BackColor = System.Drawing.Color.Transparent
        Me.pbBF.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBF.Location = New System.Drawing.Point(11, 173)
        Me.pbBF.Name = "pbBF"
        Me.pbBF.Size = New System.Drawing.Size(160, 19)
        Me.pbBF.TabIndex = 55
        Me.pbBF.TabStop = False
        '
        'ImageKnob
        '
        Me.ImageKnob.ImageStream = CType(resources.GetObject("ImageKnob.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageKnob.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageKnob.Images.SetKeyName(0, "0_grados.png")
        Me.ImageKnob.Images.SetKeyName(1, "10_grados.png")
        Me.ImageKnob.Images.SetKeyName(2, "20_grados.png")
        Me.ImageKnob.Images.SetKeyName(3, "30_grados.png")
        Me.ImageKnob.Images.SetKeyName(4, "40_grados.png")
        Me.ImageKnob.Images.SetKeyName(5, "50_grados.png")
        Me.ImageKnob.Images.SetKeyName(6, "60_grados.png")
        Me.ImageKnob.Images.SetKeyName(7, "70_grados.png")
        Me.ImageKnob.Images.SetKeyName(8, "80_grados.png")
        Me.ImageKnob.Images.SetKeyName(9, "90_grados.png")
        Me.ImageKnob.Images.SetKeyName(10, "100_grados.png")
        Me.ImageKnob.Images.SetKeyName(11, "110_grados.png")
        Me.ImageKnob.Images.SetKeyName(12, "120_grados.png")
        Me.ImageKnob.Images.SetKeyName(13, "130_grados.png")
        Me.ImageKnob.Images.SetKeyName(14, "140_grados.png")
        Me.ImageKnob.Images.SetKeyName(15, "150_grados.png")
        Me.ImageKnob.Images.SetKeyName(16, "160_grados.png")
        Me.ImageKnob.Images.SetKeyName(17, "170_grados.png")
        Me.ImageKnob.Images.SetKeyName(18, "180_grados.png")
        Me.ImageKnob.Images.SetKeyName(19, "190_grados.png")
        Me.ImageKnob.Images.SetKeyName(20, "200_grados.png")
        Me.ImageKnob.Images.SetKeyName(21, "210_grados.png")
        Me.ImageKnob.Images.SetKeyName(22, "220_grados.png")
        Me.ImageKnob.Images.SetKeyName(23, "230_grados.png")
        Me.ImageKnob.Images.SetKeyName(24, "240_grados.png")
        Me.ImageKnob.Images.SetKeyName(25, "250_grados.png")
        Me.ImageKnob.Images.SetKeyName(26, "260_grados.png")
        Me.ImageKnob.Images.SetKeyName(27, "270_grados.png")
        Me.ImageKnob.Images.SetKeyName(28, "280_grados.png")
        Me.ImageKnob.Images.SetKeyName(29, "290_grados.png")
        Me.ImageKnob.Images.SetKeyName(30, "300_grados.png")
        Me.ImageKnob.Images.SetKeyName(31, "310_grados.png")
        Me.ImageKnob.Images.SetKeyName(32, "320_grados.png")
        Me.ImageKnob.Images.SetKeyName(33, "330_grados.png")
        Me.ImageKnob.Images.SetKeyName(34, "340_grados.png")
        Me.ImageKnob.Images.SetKeyName(35, "350_grados.png")
        '
        'ctrKnob
        '
        Me.ctrKnob.BackColor = System.Drawing.Color.Transparent
        Me.ctrKnob.Location = New System.Drawing.Point(315, 262)
        Me.ctrKnob.Name = "ctrKnob"
        Me.ctrKnob.Size = New System.Drawing.Size(139, 138)
        Me.ctrKnob.TabIndex = 47
        Me.ctrKnob.TabStop = False
        '
        'btnAbout
        '
        Me.btnAbout.BackColor = System.Drawing.Color.Transparent
        Me.btnAbout.BackgroundImage = CType(resources.GetObject("btnAbout.BackgroundImage"), System.Drawing.Image)
        Me.btnAbout.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnAbout.Location = New System.Drawing.Point(660, 4)
        Me.btnAbout.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(34, 26)
        Me.btnAbout.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btnAbout.TabIndex = 48
        Me.btnAbout.TabStop = False
        '
        'Timer1
        '
        '
        'Timer2
        '
        '
        'TmrFrm4
        '
        '
        'pbBandC
        '
        Me.pbBandC.BackColor = System.Drawing.Color.Transparent
        Me.pbBandC.BackgroundImage = CType(resources.GetObject("pbBandC.BackgroundImage"), System.Drawing.Image)
        Me.pbBandC.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBandC.Location = New System.Drawing.Point(34, 305)
        Me.pbBandC.Name = "pbBandC"
        Me.pbBandC.Size = New System.Drawing.Size(52, 33)
        Me.pbBandC.TabIndex = 51
        Me.pbBandC.TabStop = False
        '
        'pbBandD
        '
        Me.pbBandD.BackColor = System.Drawing.Color.Transparent
        Me.pbBandD.BackgroundImage = CType(resources.GetObject("pbBandD.BackgroundImage"), System.Drawing.Image)
        Me.pbBandD.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBandD.Location = New System.Drawing.Point(34, 334)
        Me.pbBandD.Name = "pbBandD"
        Me.pbBandD.Size = New System.Drawing.Size(52, 33)
        Me.pbBandD.TabIndex = 52
        Me.pbBandD.TabStop = False
        '
        'pbBandE
        '
        Me.pbBandE.BackColor = System.Drawing.Color.Transparent
        Me.pbBandE.BackgroundImage = CType(resources.GetObject("pbBandE.BackgroundImage"), System.Drawing.Image)
        Me.pbBandE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBandE.Location = New System.Drawing.Point(34, 362)
        Me.pbBandE.Name = "pbBandE"
        Me.pbBandE.Size = New System.Drawing.Size(52, 33)
        Me.pbBandE.TabIndex = 53
        Me.pbBandE.TabStop = False
        '
        'pbBandByPass
        '
        Me.pbBandByPass.BackColor = System.Drawing.Color.Transparent
        Me.pbBandByPass.BackgroundImage = CType(resources.GetObject("pbBandByPass.BackgroundImage"), System.Drawing.Image)
        Me.pbBandByPass.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBandByPass.Location = New System.Drawing.Point(137, 390)
        Me.pbBandByPass.Name = "pbBandByPass"
        Me.pbBandByPass.Size = New System.Drawing.Size(52, 33)
        Me.pbBandByPass.TabIndex = 54
        Me.pbBandByPass.TabStop = False
        '
        'pbMem1
        '
        Me.pbMem1.BackColor = System.Drawing.Color.Transparent
        Me.pbMem1.Location = New System.Drawing.Point(233, 247)
        Me.pbMem1.Name = "pbMem1"
        Me.pbMem1.Size = New System.Drawing.Size(18, 12)
        Me.pbMem1.TabIndex = 63
        Me.pbMem1.TabStop = False
        Me.pbMem1.Visible = False
        '
        'pbMem2
        '
        Me.pbMem2.BackColor = System.Drawing.Color.Transparent
        Me.pbMem2.Location = New System.Drawing.Point(257, 247)
        Me.pbMem2.Name = "pbMem2"
        Me.pbMem2.Size = New System.Drawing.Size(18, 12)
        Me.pbMem2.TabIndex = 64
        Me.pbMem2.TabStop = False
        Me.pbMem2.Visible = False
        '
        'pbMem3
        '
        Me.pbMem3.BackColor = System.Drawing.Color.Transparent
        Me.pbMem3.Location = New System.Drawing.Point(291, 247)
        Me.pbMem3.Name = "pbMem3"
        Me.pbMem3.Size = New System.Drawing.Size(18, 12)
        Me.pbMem3.TabIndex = 65
        Me.pbMem3.TabStop = False
        Me.pbMem3.Visible = False
        '
        'pbMem4
        '
        Me.pbMem4.BackColor = System.Drawing.Color.Transparent
        Me.pbMem4.Location = New System.Drawing.Point(315, 247)
        Me.pbMem4.Name = "pbMem4"
        Me.pbMem4.Size = New System.Drawing.Size(18, 12)
        Me.pbMem4.TabIndex = 66
        Me.pbMem4.TabStop = False
        Me.pbMem4.Visible = False
        '
        'pbMem5
        '
        Me.pbMem5.BackColor = System.Drawing.Color.Transparent
        Me.pbMem5.Location = New System.Drawing.Point(338, 247)
        Me.pbMem5.Name = "pbMem5"
        Me.pbMem5.Size = New System.Drawing.Size(18, 12)
        Me.pbMem5.TabIndex = 67
        Me.pbMem5.TabStop = False
        Me.pbMem5.Visible = False
        '
        'pbStep10
        '
        Me.pbStep10.BackColor = System.Drawing.Color.Black
        Me.pbStep10.BackgroundImage = My.Resources.Resources.step_off
        Me.pbStep10.Location = New System.Drawing.Point(242, 310)
        Me.pbStep10.Name = "pbStep10"
        Me.pbStep10.Size = New System.Drawing.Size(26, 9)
        Me.pbStep10.TabIndex = 68
        Me.pbStep10.TabStop = False
        '
        'pbStep5
        '
        Me.pbStep5.BackColor = System.Drawing.Color.Black
        Me.pbStep5.BackgroundImage = My.Resources.Resources.step_off
        Me.pbStep5.Location = New System.Drawing.Point(242, 329)
        Me.pbStep5.Name = "pbStep5"
        Me.pbStep5.Size = New System.Drawing.Size(26, 9)
        Me.pbStep5.TabIndex = 69
        Me.pbStep5.TabStop = False
        '
        'pbStep2
        '
        Me.pbStep2.BackColor = System.Drawing.Color.Black
        Me.pbStep2.BackgroundImage = My.Resources.Resources.step_off
        Me.pbStep2.Location = New System.Drawing.Point(242, 348)
        Me.pbStep2.Name = "pbStep2"
        Me.pbStep2.Size = New System.Drawing.Size(26, 9)
        Me.pbStep2.TabIndex = 70
        Me.pbStep2.TabStop = False
        '
        'pbStep1
        '
        Me.pbStep1.BackColor = System.Drawing.Color.Black
        Me.pbStep1.BackgroundImage = My.Resources.Resources.step_off
        Me.pbStep1.Location = New System.Drawing.Point(242, 367)
        Me.pbStep1.Name = "pbStep1"
        Me.pbStep1.Size = New System.Drawing.Size(26, 9)
        Me.pbStep1.TabIndex = 71
        Me.pbStep1.TabStop = False
        '
        'pbBandB
        '
        Me.pbBandB.BackColor = System.Drawing.Color.Transparent
        Me.pbBandB.BackgroundImage = CType(resources.GetObject("pbBandB.BackgroundImage"), System.Drawing.Image)
        Me.pbBandB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBandB.Location = New System.Drawing.Point(34, 277)
        Me.pbBandB.Name = "pbBandB"
        Me.pbBandB.Size = New System.Drawing.Size(52, 33)
        Me.pbBandB.TabIndex = 72
        Me.pbBandB.TabStop = False
        '
        'pbBandA
        '
        Me.pbBandA.BackColor = System.Drawing.Color.Transparent
        Me.pbBandA.BackgroundImage = CType(resources.GetObject("pbBandA.BackgroundImage"), System.Drawing.Image)
        Me.pbBandA.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBandA.Location = New System.Drawing.Point(34, 249)
        Me.pbBandA.Name = "pbBandA"
        Me.pbBandA.Size = New System.Drawing.Size(52, 33)
        Me.pbBandA.TabIndex = 73
        Me.pbBandA.TabStop = False
        '
        'pbBandF
        '
        Me.pbBandF.BackColor = System.Drawing.Color.Transparent
        Me.pbBandF.BackgroundImage = CType(resources.GetObject("pbBandF.BackgroundImage"), System.Drawing.Image)
        Me.pbBandF.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBandF.Location = New System.Drawing.Point(34, 390)
        Me.pbBandF.Name = "pbBandF"
        Me.pbBandF.Size = New System.Drawing.Size(52, 33)
        Me.pbBandF.TabIndex = 74
        Me.pbBandF.TabStop = False
        '
        'pbAtt0
        '
        Me.pbAtt0.BackColor = System.Drawing.Color.Transparent
        Me.pbAtt0.BackgroundImage = CType(resources.GetObject("pbAtt0.BackgroundImage"), System.Drawing.Image)
        Me.pbAtt0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbAtt0.Location = New System.Drawing.Point(86, 249)
        Me.pbAtt0.Name = "pbAtt0"
        Me.pbAtt0.Size = New System.Drawing.Size(52, 33)
        Me.pbAtt0.TabIndex = 78
        Me.pbAtt0.TabStop = False
        '
        'pbAtt6
        '
        Me.pbAtt6.BackColor = System.Drawing.Color.Transparent
        Me.pbAtt6.BackgroundImage = CType(resources.GetObject("pbAtt6.BackgroundImage"), System.Drawing.Image)
        Me.pbAtt6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbAtt6.Location = New System.Drawing.Point(86, 277)
        Me.pbAtt6.Name = "pbAtt6"
        Me.pbAtt6.Size = New System.Drawing.Size(52, 33)
        Me.pbAtt6.TabIndex = 77
        Me.pbAtt6.TabStop = False
        '
        'pbAtt18
        '
        Me.pbAtt18.BackColor = System.Drawing.Color.Transparent
        Me.pbAtt18.BackgroundImage = CType(resources.GetObject("pbAtt18.BackgroundImage"), System.Drawing.Image)
        Me.pbAtt18.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbAtt18.Location = New System.Drawing.Point(86, 334)
        Me.pbAtt18.Name = "pbAtt18"
        Me.pbAtt18.Size = New System.Drawing.Size(52, 33)
        Me.pbAtt18.TabIndex = 76
        Me.pbAtt18.TabStop = False
        '
        'pbAtt12
        '
        Me.pbAtt12.BackColor = System.Drawing.Color.Transparent
        Me.pbAtt12.BackgroundImage = CType(resources.GetObject("pbAtt12.BackgroundImage"), System.Drawing.Image)
        Me.pbAtt12.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbAtt12.Location = New System.Drawing.Point(86, 305)
        Me.pbAtt12.Name = "pbAtt12"
        Me.pbAtt12.Size = New System.Drawing.Size(52, 33)
        Me.pbAtt12.TabIndex = 75
        Me.pbAtt12.TabStop = False
        '
        'pbAnt1
        '
        Me.pbAnt1.BackColor = System.Drawing.Color.Transparent
        Me.pbAnt1.BackgroundImage = CType(resources.GetObject("pbAnt1.BackgroundImage"), System.Drawing.Image)
        Me.pbAnt1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbAnt1.Location = New System.Drawing.Point(137, 249)
        Me.pbAnt1.Name = "pbAnt1"
        Me.pbAnt1.Size = New System.Drawing.Size(52, 33)
        Me.pbAnt1.TabIndex = 81
        Me.pbAnt1.TabStop = False
        '
        'pbAnt2
        '
        Me.pbAnt2.BackColor = System.Drawing.Color.Transparent
        Me.pbAnt2.BackgroundImage = CType(resources.GetObject("pbAnt2.BackgroundImage"), System.Drawing.Image)
        Me.pbAnt2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbAnt2.Location = New System.Drawing.Point(137, 277)
        Me.pbAnt2.Name = "pbAnt2"
        Me.pbAnt2.Size = New System.Drawing.Size(52, 33)
        Me.pbAnt2.TabIndex = 80
        Me.pbAnt2.TabStop = False
        '
        'pbPreAmpl
        '
        Me.pbPreAmpl.BackColor = System.Drawing.Color.Transparent
        Me.pbPreAmpl.BackgroundImage = CType(resources.GetObject("pbPreAmpl.BackgroundImage"), System.Drawing.Image)
        Me.pbPreAmpl.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbPreAmpl.Location = New System.Drawing.Point(137, 305)
        Me.pbPreAmpl.Name = "pbPreAmpl"
        Me.pbPreAmpl.Size = New System.Drawing.Size(52, 33)
        Me.pbPreAmpl.TabIndex = 79
        Me.pbPreAmpl.TabStop = False
        '
        'pbLedBand
        '
        Me.pbLedBand.BackColor = System.Drawing.Color.Transparent
        Me.pbLedBand.BackgroundImage = My.Resources.Resources.BandON
        Me.pbLedBand.Location = New System.Drawing.Point(42, 263)
        Me.pbLedBand.Name = "pbLedBand"
        Me.pbLedBand.Size = New System.Drawing.Size(12, 12)
        Me.pbLedBand.TabIndex = 82
        Me.pbLedBand.TabStop = False
        '
        'pbLedAtt
        '
        Me.pbLedAtt.BackColor = System.Drawing.Color.Transparent
        Me.pbLedAtt.BackgroundImage = My.Resources.Resources.AttON
        Me.pbLedAtt.Location = New System.Drawing.Point(95, 262)
        Me.pbLedAtt.Name = "pbLedAtt"
        Me.pbLedAtt.Size = New System.Drawing.Size(12, 12)
        Me.pbLedAtt.TabIndex = 83
        Me.pbLedAtt.TabStop = False
        '
        'pbLedAnt
        '
        Me.pbLedAnt.BackColor = System.Drawing.Color.Transparent
        Me.pbLedAnt.BackgroundImage = My.Resources.Resources.AntON
        Me.pbLedAnt.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbLedAnt.Location = New System.Drawing.Point(144, 263)
        Me.pbLedAnt.Name = "pbLedAnt"
        Me.pbLedAnt.Size = New System.Drawing.Size(12, 12)
        Me.pbLedAnt.TabIndex = 84
        Me.pbLedAnt.TabStop = False
        '
        'pbLedAmp
        '
        Me.pbLedAmp.BackColor = System.Drawing.Color.Transparent
        Me.pbLedAmp.BackgroundImage = My.Resources.Resources.AmplON
        Me.pbLedAmp.Location = New System.Drawing.Point(142, 321)
        Me.pbLedAmp.Name = "pbLedAmp"
        Me.pbLedAmp.Size = New System.Drawing.Size(12, 12)
        Me.pbLedAmp.TabIndex = 85
        Me.pbLedAmp.TabStop = False
        '
        'pbRecall
        '
        Me.pbRecall.BackColor = System.Drawing.Color.Transparent
        Me.pbRecall.BackgroundImage = CType(resources.GetObject("pbRecall.BackgroundImage"), System.Drawing.Image)
        Me.pbRecall.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbRecall.Location = New System.Drawing.Point(699, 362)
        Me.pbRecall.Name = "pbRecall"
        Me.pbRecall.Size = New System.Drawing.Size(52, 33)
        Me.pbRecall.TabIndex = 94
        Me.pbRecall.TabStop = False
        '
        'pbStore
        '
        Me.pbStore.BackColor = System.Drawing.Color.Transparent
        Me.pbStore.BackgroundImage = CType(resources.GetObject("pbStore.BackgroundImage"), System.Drawing.Image)
        Me.pbStore.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbStore.Location = New System.Drawing.Point(699, 318)
        Me.pbStore.Name = "pbStore"
        Me.pbStore.Size = New System.Drawing.Size(52, 33)
        Me.pbStore.TabIndex = 93
        Me.pbStore.TabStop = False
        '
        'pbClear
        '
        Me.pbClear.BackColor = System.Drawing.Color.Transparent
        Me.pbClear.BackgroundImage = CType(resources.GetObject("pbClear.BackgroundImage"), System.Drawing.Image)
        Me.pbClear.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbClear.Location = New System.Drawing.Point(699, 274)
        Me.pbClear.Name = "pbClear"
        Me.pbClear.Size = New System.Drawing.Size(52, 33)
        Me.pbClear.TabIndex = 92
        Me.pbClear.TabStop = False
        '
        'mnContext
        '
        Me.mnContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetFrequencyToolStripMenuItem, Me.I2CSlavesAddressesToolStripMenuItem, Me.WriteTablesIntoHwToolStripMenuItem, Me.LogfileToolStripMenuItem, Me.FirmwareUpdateToolStripMenuItem, Me.mnClient, Me.mnServer, Me.mnCATcmd})
        Me.mnContext.Name = "mnContext"
        Me.mnContext.Size = New System.Drawing.Size(218, 180)
        '
        'SetFrequencyToolStripMenuItem
        '
        Me.SetFrequencyToolStripMenuItem.Name = "SetFrequencyToolStripMenuItem"
        Me.SetFrequencyToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.SetFrequencyToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.SetFrequencyToolStripMenuItem.Text = "Set &Frequency..."
        '
        'I2CSlavesAddressesToolStripMenuItem
        '
        Me.I2CSlavesAddressesToolStripMenuItem.Name = "I2CSlavesAddressesToolStripMenuItem"
        Me.I2CSlavesAddressesToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.I2CSlavesAddressesToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.I2CSlavesAddressesToolStripMenuItem.Text = "I2C Slaves' &Addresses..."
        '
        'WriteTablesIntoHwToolStripMenuItem
        '
        Me.WriteTablesIntoHwToolStripMenuItem.Name = "WriteTablesIntoHwToolStripMenuItem"
        Me.WriteTablesIntoHwToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.WriteTablesIntoHwToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.WriteTablesIntoHwToolStripMenuItem.Text = "&Write tables..."
        '
        'LogfileToolStripMenuItem
        '
        Me.LogfileToolStripMenuItem.Name = "LogfileToolStripMenuItem"
        Me.LogfileToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.LogfileToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.LogfileToolStripMenuItem.Text = "&Logfile..."
        '
        'FirmwareUpdateToolStripMenuItem
        '
        Me.FirmwareUpdateToolStripMenuItem.Name = "FirmwareUpdateToolStripMenuItem"
        Me.FirmwareUpdateToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.FirmwareUpdateToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.FirmwareUpdateToolStripMenuItem.Text = "&Firmware update..."
        '
        'mnClient
        '
        Me.mnClient.Name = "mnClient"
        Me.mnClient.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.mnClient.Size = New System.Drawing.Size(217, 22)
        Me.mnClient.Text = "Remote &Client..."
        '
        'mnServer
        '
        Me.mnServer.Name = "mnServer"
        Me.mnServer.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.mnServer.Size = New System.Drawing.Size(217, 22)
        Me.mnServer.Text = "Remote &Server..."
        '
        'mnCATcmd
        '
        Me.mnCATcmd.Name = "mnCATcmd"
        Me.mnCATcmd.ShortcutKeys = System.Windows.Forms.Keys.F10
        Me.mnCATcmd.Size = New System.Drawing.Size(217, 22)
        Me.mnCATcmd.Text = "Send CAT command..."
        '
        'TmrInitialLayout
        '
        '
        'pbLegend
        '
        Me.pbLegend.BackColor = System.Drawing.Color.White
        Me.pbLegend.BackgroundImage = My.Resources.Resources.RENREVEL_PRESEL_2020_legend
        Me.pbLegend.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbLegend.Location = New System.Drawing.Point(228, 401)
        Me.pbLegend.Name = "pbLegend"
        Me.pbLegend.Size = New System.Drawing.Size(220, 21)
        Me.pbLegend.TabIndex = 95
        Me.pbLegend.TabStop = False
        '
        'Form1
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.Black
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(774, 427)
        Me.ControlBox = False
        Me.Controls.Add(Me.pbLegend)
        Me.Controls.Add(Me.btnAbout)
        Me.Controls.Add(Me.pbRecall)
        Me.Controls.Add(Me.pbStore)
        Me.Controls.Add(Me.pbClear)
        Me.Controls.Add(Me.btnMinimize)
        Me.Controls.Add(Me.pbLedAmp)
        Me.Controls.Add(Me.pbLedAnt)
        Me.Controls.Add(Me.pbLedAtt)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.pbLedBand)
        Me.Controls.Add(Me.pbAnt1)
        Me.Controls.Add(Me.pbAnt2)
        Me.Controls.Add(Me.pbPreAmpl)
        Me.Controls.Add(Me.pbAtt0)
        Me.Controls.Add(Me.pbAtt6)
        Me.Controls.Add(Me.pbAtt18)
        Me.Controls.Add(Me.pbAtt12)
        Me.Controls.Add(Me.pbBandF)
        Me.Controls.Add(Me.pbBandA)
        Me.Controls.Add(Me.pbBandB)
        Me.Controls.Add(Me.pbStep1)
        Me.Controls.Add(Me.pbStep2)
        Me.Controls.Add(Me.pbStep5)
        Me.Controls.Add(Me.pbStep10)
        Me.Controls.Add(Me.lblFr)
        Me.Controls.Add(Me.pbMem5)
        Me.Controls.Add(Me.pbMem4)
        Me.Controls.Add(Me.pbMem3)
        Me.Controls.Add(Me.pbMem2)
        Me.Controls.Add(Me.pbMem1)
        Me.Controls.Add(Me.pbBandByPass)
        Me.Controls.Add(Me.pbBandE)
        Me.Controls.Add(Me.pbBandD)
        Me.Controls.Add(Me.pbBandC)
        Me.Controls.Add(Me.ctrMem)
        Me.Controls.Add(Me.tunNum)
        Me.Controls.Add(Me.ctrKnob)
        Me.Controls.Add(Me.Panel1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RENREVEL-Preselector"
        Me.TransparencyKey = System.Drawing.Color.Blue
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnMinimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctrMem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.pbBE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctrKnob, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAbout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBandC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBandD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBandE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBandByPass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbStep10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbStep5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbStep2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbStep1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBandB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBandA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBandF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAtt0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAtt6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAtt18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAtt12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAnt1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAnt2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbPreAmpl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLedBand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLedAtt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLedAnt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLedAmp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbRecall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbStore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbClear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnContext.ResumeLayout(False)
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLegend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
