<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormAdminEjendomme
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lbVejnavn = New System.Windows.Forms.ListBox()
        Me.btnTilfoejFraAdresse = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbPostnr = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbHusnr = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbVejnavn = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbEjerlavsnavn = New System.Windows.Forms.ListBox()
        Me.tbEjerlavsnavn = New System.Windows.Forms.TextBox()
        Me.btnTilfoejFraMatrikelnr = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbMatrikelnr = New System.Windows.Forms.TextBox()
        Me.btnSletEjendom = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tvEjendomme = New System.Windows.Forms.TreeView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.llEksportMIAdistribution = New System.Windows.Forms.LinkLabel()
        Me.btnSletAlleEjendomme = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.lbVejnavn)
        Me.GroupBox1.Controls.Add(Me.btnTilfoejFraAdresse)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.tbPostnr)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.tbHusnr)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.tbVejnavn)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(412, 230)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tilføj ejendom via adresse"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 122)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 17)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Vejnavn"
        '
        'lbVejnavn
        '
        Me.lbVejnavn.FormattingEnabled = True
        Me.lbVejnavn.ItemHeight = 16
        Me.lbVejnavn.Location = New System.Drawing.Point(125, 122)
        Me.lbVejnavn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lbVejnavn.Name = "lbVejnavn"
        Me.lbVejnavn.Size = New System.Drawing.Size(260, 84)
        Me.lbVejnavn.TabIndex = 40
        '
        'btnTilfoejFraAdresse
        '
        Me.btnTilfoejFraAdresse.Enabled = False
        Me.btnTilfoejFraAdresse.Location = New System.Drawing.Point(287, 86)
        Me.btnTilfoejFraAdresse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnTilfoejFraAdresse.Name = "btnTilfoejFraAdresse"
        Me.btnTilfoejFraAdresse.Size = New System.Drawing.Size(100, 28)
        Me.btnTilfoejFraAdresse.TabIndex = 30
        Me.btnTilfoejFraAdresse.Text = "Tilføj"
        Me.btnTilfoejFraAdresse.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 30)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Postnr.:"
        '
        'tbPostnr
        '
        Me.tbPostnr.Location = New System.Drawing.Point(125, 27)
        Me.tbPostnr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbPostnr.Name = "tbPostnr"
        Me.tbPostnr.Size = New System.Drawing.Size(52, 22)
        Me.tbPostnr.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 94)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 17)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Husnr.:"
        '
        'tbHusnr
        '
        Me.tbHusnr.Enabled = False
        Me.tbHusnr.Location = New System.Drawing.Point(125, 89)
        Me.tbHusnr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbHusnr.Name = "tbHusnr"
        Me.tbHusnr.Size = New System.Drawing.Size(139, 22)
        Me.tbHusnr.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 62)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Søg vejnavn:"
        '
        'tbVejnavn
        '
        Me.tbVejnavn.Enabled = False
        Me.tbVejnavn.Location = New System.Drawing.Point(125, 59)
        Me.tbVejnavn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbVejnavn.Name = "tbVejnavn"
        Me.tbVejnavn.Size = New System.Drawing.Size(139, 22)
        Me.tbVejnavn.TabIndex = 10
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.lbEjerlavsnavn)
        Me.GroupBox2.Controls.Add(Me.tbEjerlavsnavn)
        Me.GroupBox2.Controls.Add(Me.btnTilfoejFraMatrikelnr)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.tbMatrikelnr)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 252)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(412, 194)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tilføj ejendom via matrikelnummer"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 94)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 17)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Ejerlavsnavn:"
        '
        'lbEjerlavsnavn
        '
        Me.lbEjerlavsnavn.FormattingEnabled = True
        Me.lbEjerlavsnavn.ItemHeight = 16
        Me.lbEjerlavsnavn.Location = New System.Drawing.Point(125, 94)
        Me.lbEjerlavsnavn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lbEjerlavsnavn.Name = "lbEjerlavsnavn"
        Me.lbEjerlavsnavn.Size = New System.Drawing.Size(260, 84)
        Me.lbEjerlavsnavn.TabIndex = 30
        '
        'tbEjerlavsnavn
        '
        Me.tbEjerlavsnavn.Location = New System.Drawing.Point(125, 62)
        Me.tbEjerlavsnavn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbEjerlavsnavn.Name = "tbEjerlavsnavn"
        Me.tbEjerlavsnavn.Size = New System.Drawing.Size(119, 22)
        Me.tbEjerlavsnavn.TabIndex = 10
        '
        'btnTilfoejFraMatrikelnr
        '
        Me.btnTilfoejFraMatrikelnr.Enabled = False
        Me.btnTilfoejFraMatrikelnr.Location = New System.Drawing.Point(287, 59)
        Me.btnTilfoejFraMatrikelnr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnTilfoejFraMatrikelnr.Name = "btnTilfoejFraMatrikelnr"
        Me.btnTilfoejFraMatrikelnr.Size = New System.Drawing.Size(100, 28)
        Me.btnTilfoejFraMatrikelnr.TabIndex = 20
        Me.btnTilfoejFraMatrikelnr.Text = "Tilføj"
        Me.btnTilfoejFraMatrikelnr.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 65)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 17)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Ejerlavsnavn/nr.:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 33)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 17)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Matrikelnr.:"
        '
        'tbMatrikelnr
        '
        Me.tbMatrikelnr.Location = New System.Drawing.Point(125, 30)
        Me.tbMatrikelnr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbMatrikelnr.Name = "tbMatrikelnr"
        Me.tbMatrikelnr.Size = New System.Drawing.Size(119, 22)
        Me.tbMatrikelnr.TabIndex = 0
        '
        'btnSletEjendom
        '
        Me.btnSletEjendom.Location = New System.Drawing.Point(16, 612)
        Me.btnSletEjendom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSletEjendom.Name = "btnSletEjendom"
        Me.btnSletEjendom.Size = New System.Drawing.Size(136, 28)
        Me.btnSletEjendom.TabIndex = 3
        Me.btnSletEjendom.Text = "Slet valgt ejendom"
        Me.btnSletEjendom.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(299, 612)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(129, 28)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'tvEjendomme
        '
        Me.tvEjendomme.Location = New System.Drawing.Point(16, 454)
        Me.tvEjendomme.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tvEjendomme.Name = "tvEjendomme"
        Me.tvEjendomme.Size = New System.Drawing.Size(411, 149)
        Me.tvEjendomme.TabIndex = 2
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.tsStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 685)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(444, 26)
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(52, 20)
        Me.ToolStripStatusLabel1.Text = "Status:"
        '
        'tsStatus
        '
        Me.tsStatus.Name = "tsStatus"
        Me.tsStatus.Size = New System.Drawing.Size(29, 20)
        Me.tsStatus.Text = "OK"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'llEksportMIAdistribution
        '
        Me.llEksportMIAdistribution.AutoSize = True
        Me.llEksportMIAdistribution.Location = New System.Drawing.Point(37, 652)
        Me.llEksportMIAdistribution.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.llEksportMIAdistribution.Name = "llEksportMIAdistribution"
        Me.llEksportMIAdistribution.Size = New System.Drawing.Size(381, 17)
        Me.llEksportMIAdistribution.TabIndex = 7
        Me.llEksportMIAdistribution.TabStop = True
        Me.llEksportMIAdistribution.Text = "Eksporter jordstykker til uploadfil til brug på MIA-distribution"
        '
        'btnSletAlleEjendomme
        '
        Me.btnSletAlleEjendomme.Location = New System.Drawing.Point(161, 612)
        Me.btnSletAlleEjendomme.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSletAlleEjendomme.Name = "btnSletAlleEjendomme"
        Me.btnSletAlleEjendomme.Size = New System.Drawing.Size(129, 28)
        Me.btnSletAlleEjendomme.TabIndex = 4
        Me.btnSletAlleEjendomme.Text = "Slet alle"
        Me.btnSletAlleEjendomme.UseVisualStyleBackColor = True
        '
        'FormAdminEjendomme
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 711)
        Me.Controls.Add(Me.btnSletAlleEjendomme)
        Me.Controls.Add(Me.llEksportMIAdistribution)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.tvEjendomme)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnSletEjendom)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAdminEjendomme"
        Me.Text = "Administrér ejendomme"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents tbVejnavn As TextBox
    Friend WithEvents btnTilfoejFraAdresse As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents tbPostnr As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents tbHusnr As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnTilfoejFraMatrikelnr As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents tbMatrikelnr As TextBox
    Friend WithEvents btnSletEjendom As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents tvEjendomme As TreeView
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents tsStatus As ToolStripStatusLabel
    Friend WithEvents tbEjerlavsnavn As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents lbEjerlavsnavn As ListBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents lbVejnavn As ListBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Timer2 As Timer
    Friend WithEvents llEksportMIAdistribution As LinkLabel
    Friend WithEvents btnSletAlleEjendomme As Button
End Class
