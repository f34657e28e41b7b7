Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.panelTegning = New System.Windows.Forms.Panel()
        Me.btnVejnavn = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnFritekst = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnZoomWindow = New System.Windows.Forms.Button()
        Me.btnPlacerCentroide = New System.Windows.Forms.Button()
        Me.btnGemProjekt = New System.Windows.Forms.Button()
        Me.btnAabnProjekt = New System.Windows.Forms.Button()
        Me.btnZoomTastMaalforhold = New System.Windows.Forms.Button()
        Me.btnOptagAfstand = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.llLaesWMSIgen = New System.Windows.Forms.LinkLabel()
        Me.cbWMSValg = New System.Windows.Forms.ComboBox()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnAdminEjendomme = New System.Windows.Forms.Button()
        Me.btnIndstillinger = New System.Windows.Forms.Button()
        Me.btnPlacerBygning = New System.Windows.Forms.Button()
        Me.btnDelFlade = New System.Windows.Forms.Button()
        Me.btnOpretSelvstaendigEjendom = New System.Windows.Forms.Button()
        Me.btnOverfoerflade = New System.Windows.Forms.Button()
        Me.btnRedigerEjendom = New System.Windows.Forms.Button()
        Me.BtnZoomExtents = New System.Windows.Forms.Button()
        Me.btnPan = New System.Windows.Forms.Button()
        Me.btnZoomUd = New System.Windows.Forms.Button()
        Me.btnZoomInd = New System.Windows.Forms.Button()
        Me.toolTipIkoner = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.panelTegning.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelTegning
        '
        Me.panelTegning.Controls.Add(Me.btnVejnavn)
        Me.panelTegning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelTegning.Location = New System.Drawing.Point(0, 41)
        Me.panelTegning.Name = "panelTegning"
        Me.panelTegning.Size = New System.Drawing.Size(1132, 509)
        Me.panelTegning.TabIndex = 5
        '
        'btnVejnavn
        '
        Me.btnVejnavn.Enabled = False
        Me.btnVejnavn.Image = CType(resources.GetObject("btnVejnavn.Image"), System.Drawing.Image)
        Me.btnVejnavn.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnVejnavn.Location = New System.Drawing.Point(627, 73)
        Me.btnVejnavn.Name = "btnVejnavn"
        Me.btnVejnavn.Size = New System.Drawing.Size(40, 40)
        Me.btnVejnavn.TabIndex = 98
        Me.btnVejnavn.UseVisualStyleBackColor = True
        Me.btnVejnavn.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.btnFritekst)
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.btnZoomWindow)
        Me.Panel1.Controls.Add(Me.btnPlacerCentroide)
        Me.Panel1.Controls.Add(Me.btnGemProjekt)
        Me.Panel1.Controls.Add(Me.btnAabnProjekt)
        Me.Panel1.Controls.Add(Me.btnZoomTastMaalforhold)
        Me.Panel1.Controls.Add(Me.btnOptagAfstand)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.btnPrint)
        Me.Panel1.Controls.Add(Me.btnAdminEjendomme)
        Me.Panel1.Controls.Add(Me.btnIndstillinger)
        Me.Panel1.Controls.Add(Me.btnPlacerBygning)
        Me.Panel1.Controls.Add(Me.btnDelFlade)
        Me.Panel1.Controls.Add(Me.btnOpretSelvstaendigEjendom)
        Me.Panel1.Controls.Add(Me.btnOverfoerflade)
        Me.Panel1.Controls.Add(Me.btnRedigerEjendom)
        Me.Panel1.Controls.Add(Me.BtnZoomExtents)
        Me.Panel1.Controls.Add(Me.btnPan)
        Me.Panel1.Controls.Add(Me.btnZoomUd)
        Me.Panel1.Controls.Add(Me.btnZoomInd)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1132, 41)
        Me.Panel1.TabIndex = 6
        '
        'btnFritekst
        '
        Me.btnFritekst.Enabled = False
        Me.btnFritekst.Image = CType(resources.GetObject("btnFritekst.Image"), System.Drawing.Image)
        Me.btnFritekst.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnFritekst.Location = New System.Drawing.Point(624, 0)
        Me.btnFritekst.Name = "btnFritekst"
        Me.btnFritekst.Size = New System.Drawing.Size(40, 40)
        Me.btnFritekst.TabIndex = 99
        Me.btnFritekst.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Image = My.Resources.HelpIcon2
        Me.btnHelp.Location = New System.Drawing.Point(810, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(40, 40)
        Me.btnHelp.TabIndex = 130
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnZoomWindow
        '
        Me.btnZoomWindow.Enabled = False
        Me.btnZoomWindow.Image = CType(resources.GetObject("btnZoomWindow.Image"), System.Drawing.Image)
        Me.btnZoomWindow.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnZoomWindow.Location = New System.Drawing.Point(172, 0)
        Me.btnZoomWindow.Name = "btnZoomWindow"
        Me.btnZoomWindow.Size = New System.Drawing.Size(40, 40)
        Me.btnZoomWindow.TabIndex = 15
        Me.btnZoomWindow.UseVisualStyleBackColor = True
        '
        'btnPlacerCentroide
        '
        Me.btnPlacerCentroide.Enabled = False
        Me.btnPlacerCentroide.Image = CType(resources.GetObject("btnPlacerCentroide.Image"), System.Drawing.Image)
        Me.btnPlacerCentroide.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnPlacerCentroide.Location = New System.Drawing.Point(578, 0)
        Me.btnPlacerCentroide.Name = "btnPlacerCentroide"
        Me.btnPlacerCentroide.Size = New System.Drawing.Size(40, 40)
        Me.btnPlacerCentroide.TabIndex = 95
        Me.btnPlacerCentroide.UseVisualStyleBackColor = True
        '
        'btnGemProjekt
        '
        Me.btnGemProjekt.Enabled = False
        Me.btnGemProjekt.Image = My.Resources.save1
        Me.btnGemProjekt.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnGemProjekt.Location = New System.Drawing.Point(86, 0)
        Me.btnGemProjekt.Name = "btnGemProjekt"
        Me.btnGemProjekt.Size = New System.Drawing.Size(40, 40)
        Me.btnGemProjekt.TabIndex = 7
        Me.btnGemProjekt.UseVisualStyleBackColor = True
        '
        'btnAabnProjekt
        '
        Me.btnAabnProjekt.Enabled = False
        Me.btnAabnProjekt.Image = My.Resources.open
        Me.btnAabnProjekt.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnAabnProjekt.Location = New System.Drawing.Point(46, 0)
        Me.btnAabnProjekt.Name = "btnAabnProjekt"
        Me.btnAabnProjekt.Size = New System.Drawing.Size(40, 40)
        Me.btnAabnProjekt.TabIndex = 4
        Me.btnAabnProjekt.UseVisualStyleBackColor = True
        '
        'btnZoomTastMaalforhold
        '
        Me.btnZoomTastMaalforhold.Enabled = False
        Me.btnZoomTastMaalforhold.Image = CType(resources.GetObject("btnZoomTastMaalforhold.Image"), System.Drawing.Image)
        Me.btnZoomTastMaalforhold.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnZoomTastMaalforhold.Location = New System.Drawing.Point(252, 0)
        Me.btnZoomTastMaalforhold.Name = "btnZoomTastMaalforhold"
        Me.btnZoomTastMaalforhold.Size = New System.Drawing.Size(40, 40)
        Me.btnZoomTastMaalforhold.TabIndex = 25
        Me.btnZoomTastMaalforhold.UseVisualStyleBackColor = True
        '
        'btnOptagAfstand
        '
        Me.btnOptagAfstand.Enabled = False
        Me.btnOptagAfstand.Image = CType(resources.GetObject("btnOptagAfstand.Image"), System.Drawing.Image)
        Me.btnOptagAfstand.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnOptagAfstand.Location = New System.Drawing.Point(673, 0)
        Me.btnOptagAfstand.Name = "btnOptagAfstand"
        Me.btnOptagAfstand.Size = New System.Drawing.Size(40, 40)
        Me.btnOptagAfstand.TabIndex = 100
        Me.btnOptagAfstand.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.llLaesWMSIgen)
        Me.GroupBox1.Controls.Add(Me.cbWMSValg)
        Me.GroupBox1.Location = New System.Drawing.Point(932, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(188, 41)
        Me.GroupBox1.TabIndex = 140
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Baggrundskort         "
        '
        'llLaesWMSIgen
        '
        Me.llLaesWMSIgen.AutoSize = True
        Me.llLaesWMSIgen.Location = New System.Drawing.Point(99, 0)
        Me.llLaesWMSIgen.Name = "llLaesWMSIgen"
        Me.llLaesWMSIgen.Size = New System.Drawing.Size(79, 13)
        Me.llLaesWMSIgen.TabIndex = 131
        Me.llLaesWMSIgen.TabStop = True
        Me.llLaesWMSIgen.Text = "Genindlæs (F5)"
        '
        'cbWMSValg
        '
        Me.cbWMSValg.FormattingEnabled = True
        Me.cbWMSValg.Location = New System.Drawing.Point(6, 14)
        Me.cbWMSValg.MaxDropDownItems = 100
        Me.cbWMSValg.Name = "cbWMSValg"
        Me.cbWMSValg.Size = New System.Drawing.Size(172, 21)
        Me.cbWMSValg.TabIndex = 130
        Me.cbWMSValg.Text = "Intet baggrundskort"
        '
        'btnPrint
        '
        Me.btnPrint.Enabled = False
        Me.btnPrint.Image = My.Resources.print
        Me.btnPrint.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnPrint.Location = New System.Drawing.Point(718, 0)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(40, 40)
        Me.btnPrint.TabIndex = 110
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnAdminEjendomme
        '
        Me.btnAdminEjendomme.Enabled = False
        Me.btnAdminEjendomme.Image = My.Resources.adminejendomme
        Me.btnAdminEjendomme.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnAdminEjendomme.Location = New System.Drawing.Point(0, 0)
        Me.btnAdminEjendomme.Name = "btnAdminEjendomme"
        Me.btnAdminEjendomme.Size = New System.Drawing.Size(40, 40)
        Me.btnAdminEjendomme.TabIndex = 0
        Me.btnAdminEjendomme.UseVisualStyleBackColor = True
        '
        'btnIndstillinger
        '
        Me.btnIndstillinger.Image = CType(resources.GetObject("btnIndstillinger.Image"), System.Drawing.Image)
        Me.btnIndstillinger.Location = New System.Drawing.Point(764, 0)
        Me.btnIndstillinger.Name = "btnIndstillinger"
        Me.btnIndstillinger.Size = New System.Drawing.Size(40, 40)
        Me.btnIndstillinger.TabIndex = 120
        Me.btnIndstillinger.UseVisualStyleBackColor = True
        '
        'btnPlacerBygning
        '
        Me.btnPlacerBygning.Enabled = False
        Me.btnPlacerBygning.Image = My.Resources.placerbygning
        Me.btnPlacerBygning.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnPlacerBygning.Location = New System.Drawing.Point(538, 0)
        Me.btnPlacerBygning.Name = "btnPlacerBygning"
        Me.btnPlacerBygning.Size = New System.Drawing.Size(40, 40)
        Me.btnPlacerBygning.TabIndex = 90
        Me.btnPlacerBygning.UseVisualStyleBackColor = True
        '
        'btnDelFlade
        '
        Me.btnDelFlade.Enabled = False
        Me.btnDelFlade.Image = My.Resources.delflade
        Me.btnDelFlade.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnDelFlade.Location = New System.Drawing.Point(498, 0)
        Me.btnDelFlade.Name = "btnDelFlade"
        Me.btnDelFlade.Size = New System.Drawing.Size(40, 40)
        Me.btnDelFlade.TabIndex = 80
        Me.btnDelFlade.UseVisualStyleBackColor = True
        '
        'btnOpretSelvstaendigEjendom
        '
        Me.btnOpretSelvstaendigEjendom.Enabled = False
        Me.btnOpretSelvstaendigEjendom.Image = My.Resources.opretfladeselvstaendigejendom
        Me.btnOpretSelvstaendigEjendom.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnOpretSelvstaendigEjendom.Location = New System.Drawing.Point(458, 0)
        Me.btnOpretSelvstaendigEjendom.Name = "btnOpretSelvstaendigEjendom"
        Me.btnOpretSelvstaendigEjendom.Size = New System.Drawing.Size(40, 40)
        Me.btnOpretSelvstaendigEjendom.TabIndex = 70
        Me.btnOpretSelvstaendigEjendom.UseVisualStyleBackColor = True
        '
        'btnOverfoerflade
        '
        Me.btnOverfoerflade.Enabled = False
        Me.btnOverfoerflade.Image = My.Resources.overfoerflade
        Me.btnOverfoerflade.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnOverfoerflade.Location = New System.Drawing.Point(418, 0)
        Me.btnOverfoerflade.Name = "btnOverfoerflade"
        Me.btnOverfoerflade.Size = New System.Drawing.Size(40, 40)
        Me.btnOverfoerflade.TabIndex = 60
        Me.btnOverfoerflade.UseVisualStyleBackColor = True
        '
        'btnRedigerEjendom
        '
        Me.btnRedigerEjendom.BackColor = System.Drawing.SystemColors.Control
        Me.btnRedigerEjendom.Enabled = False
        Me.btnRedigerEjendom.Image = My.Resources.skiftfarve
        Me.btnRedigerEjendom.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnRedigerEjendom.Location = New System.Drawing.Point(378, 0)
        Me.btnRedigerEjendom.Name = "btnRedigerEjendom"
        Me.btnRedigerEjendom.Size = New System.Drawing.Size(40, 40)
        Me.btnRedigerEjendom.TabIndex = 50
        Me.btnRedigerEjendom.UseVisualStyleBackColor = False
        '
        'BtnZoomExtents
        '
        Me.BtnZoomExtents.Enabled = False
        Me.BtnZoomExtents.Image = My.Resources.zoomextents
        Me.BtnZoomExtents.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.BtnZoomExtents.Location = New System.Drawing.Point(332, 0)
        Me.BtnZoomExtents.Name = "BtnZoomExtents"
        Me.BtnZoomExtents.Size = New System.Drawing.Size(40, 40)
        Me.BtnZoomExtents.TabIndex = 40
        Me.BtnZoomExtents.UseVisualStyleBackColor = True
        '
        'btnPan
        '
        Me.btnPan.Enabled = False
        Me.btnPan.Image = My.Resources.pan
        Me.btnPan.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnPan.Location = New System.Drawing.Point(292, 0)
        Me.btnPan.Name = "btnPan"
        Me.btnPan.Size = New System.Drawing.Size(40, 40)
        Me.btnPan.TabIndex = 30
        Me.btnPan.UseVisualStyleBackColor = True
        '
        'btnZoomUd
        '
        Me.btnZoomUd.Enabled = False
        Me.btnZoomUd.Image = My.Resources.zoomout
        Me.btnZoomUd.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnZoomUd.Location = New System.Drawing.Point(212, 0)
        Me.btnZoomUd.Name = "btnZoomUd"
        Me.btnZoomUd.Size = New System.Drawing.Size(40, 40)
        Me.btnZoomUd.TabIndex = 20
        Me.btnZoomUd.UseVisualStyleBackColor = True
        '
        'btnZoomInd
        '
        Me.btnZoomInd.Enabled = False
        Me.btnZoomInd.Image = My.Resources.zoomin
        Me.btnZoomInd.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnZoomInd.Location = New System.Drawing.Point(132, 0)
        Me.btnZoomInd.Name = "btnZoomInd"
        Me.btnZoomInd.Size = New System.Drawing.Size(40, 40)
        Me.btnZoomInd.TabIndex = 10
        Me.btnZoomInd.UseVisualStyleBackColor = True
        '
        'toolTipIkoner
        '
        Me.toolTipIkoner.ShowAlways = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 550)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1132, 22)
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(1117, 17)
        Me.ToolStripStatusLabel2.Spring = True
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(0, 17)
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1132, 572)
        Me.Controls.Add(Me.panelTegning)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Form1"
        Me.Text = "NorvoTia v. 20241210"
        Me.panelTegning.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
