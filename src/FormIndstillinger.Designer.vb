<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormIndstillinger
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblKMSPassword = New System.Windows.Forms.Label()
        Me.lblKMSBrugernavn = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnFortryd = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbLogo = New System.Windows.Forms.ComboBox()
        Me.lblLogo = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblDatafordelerPassword = New System.Windows.Forms.Label()
        Me.lblDatafordelerBrugernavn = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.lblTransparencyPercent = New System.Windows.Forms.Label()
        Me.trackbarTransparency = New System.Windows.Forms.TrackBar()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbPrintBundMargin = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.trackbarTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblKMSPassword)
        Me.GroupBox1.Controls.Add(Me.lblKMSBrugernavn)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(371, 116)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "KMS Kortforsyningen"
        '
        'lblKMSPassword
        '
        Me.lblKMSPassword.AutoSize = True
        Me.lblKMSPassword.Location = New System.Drawing.Point(127, 70)
        Me.lblKMSPassword.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblKMSPassword.Name = "lblKMSPassword"
        Me.lblKMSPassword.Size = New System.Drawing.Size(0, 17)
        Me.lblKMSPassword.TabIndex = 4
        '
        'lblKMSBrugernavn
        '
        Me.lblKMSBrugernavn.AutoSize = True
        Me.lblKMSBrugernavn.Location = New System.Drawing.Point(127, 38)
        Me.lblKMSBrugernavn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblKMSBrugernavn.Name = "lblKMSBrugernavn"
        Me.lblKMSBrugernavn.Size = New System.Drawing.Size(0, 17)
        Me.lblKMSBrugernavn.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 70)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Password:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 38)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Brugernavn:"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(107, 571)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 28)
        Me.btnOK.TabIndex = 14
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnFortryd
        '
        Me.btnFortryd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnFortryd.Location = New System.Drawing.Point(215, 571)
        Me.btnFortryd.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnFortryd.Name = "btnFortryd"
        Me.btnFortryd.Size = New System.Drawing.Size(100, 28)
        Me.btnFortryd.TabIndex = 16
        Me.btnFortryd.Text = "Fortryd"
        Me.btnFortryd.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbLogo)
        Me.GroupBox2.Controls.Add(Me.lblLogo)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 260)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(371, 98)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Korthoved"
        '
        'cbLogo
        '
        Me.cbLogo.FormattingEnabled = True
        Me.cbLogo.Location = New System.Drawing.Point(12, 50)
        Me.cbLogo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbLogo.Name = "cbLogo"
        Me.cbLogo.Size = New System.Drawing.Size(349, 24)
        Me.cbLogo.TabIndex = 1
        '
        'lblLogo
        '
        Me.lblLogo.AutoSize = True
        Me.lblLogo.Location = New System.Drawing.Point(8, 31)
        Me.lblLogo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLogo.Name = "lblLogo"
        Me.lblLogo.Size = New System.Drawing.Size(292, 17)
        Me.lblLogo.TabIndex = 0
        Me.lblLogo.Text = "Logo (anvendes i korthoved i 40mm bredde):"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblDatafordelerPassword)
        Me.GroupBox4.Controls.Add(Me.lblDatafordelerBrugernavn)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 138)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(371, 114)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Tjenestebruger på datafordeler.dk"
        '
        'lblDatafordelerPassword
        '
        Me.lblDatafordelerPassword.AutoSize = True
        Me.lblDatafordelerPassword.Location = New System.Drawing.Point(127, 70)
        Me.lblDatafordelerPassword.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDatafordelerPassword.Name = "lblDatafordelerPassword"
        Me.lblDatafordelerPassword.Size = New System.Drawing.Size(0, 17)
        Me.lblDatafordelerPassword.TabIndex = 6
        '
        'lblDatafordelerBrugernavn
        '
        Me.lblDatafordelerBrugernavn.AutoSize = True
        Me.lblDatafordelerBrugernavn.Location = New System.Drawing.Point(127, 38)
        Me.lblDatafordelerBrugernavn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDatafordelerBrugernavn.Name = "lblDatafordelerBrugernavn"
        Me.lblDatafordelerBrugernavn.Size = New System.Drawing.Size(0, 17)
        Me.lblDatafordelerBrugernavn.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 70)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 17)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Password:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 38)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 17)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Brugernavn:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lblTransparencyPercent)
        Me.GroupBox5.Controls.Add(Me.trackbarTransparency)
        Me.GroupBox5.Location = New System.Drawing.Point(16, 366)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(371, 80)
        Me.GroupBox5.TabIndex = 17
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Jordstykke-transparens"
        '
        'lblTransparencyPercent
        '
        Me.lblTransparencyPercent.AutoSize = True
        Me.lblTransparencyPercent.Location = New System.Drawing.Point(253, 34)
        Me.lblTransparencyPercent.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTransparencyPercent.Name = "lblTransparencyPercent"
        Me.lblTransparencyPercent.Size = New System.Drawing.Size(0, 17)
        Me.lblTransparencyPercent.TabIndex = 1
        '
        'trackbarTransparency
        '
        Me.trackbarTransparency.LargeChange = 10
        Me.trackbarTransparency.Location = New System.Drawing.Point(107, 23)
        Me.trackbarTransparency.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.trackbarTransparency.Maximum = 100
        Me.trackbarTransparency.Name = "trackbarTransparency"
        Me.trackbarTransparency.Size = New System.Drawing.Size(139, 56)
        Me.trackbarTransparency.SmallChange = 5
        Me.trackbarTransparency.TabIndex = 0
        Me.trackbarTransparency.TickFrequency = 10
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.tbPrintBundMargin)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 455)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(369, 84)
        Me.GroupBox3.TabIndex = 18
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Øvrigt"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(232, 38)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 17)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "mm"
        '
        'tbPrintBundMargin
        '
        Me.tbPrintBundMargin.Location = New System.Drawing.Point(167, 34)
        Me.tbPrintBundMargin.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbPrintBundMargin.Name = "tbPrintBundMargin"
        Me.tbPrintBundMargin.Size = New System.Drawing.Size(56, 22)
        Me.tbPrintBundMargin.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 38)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(153, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Bundmargin på printer:"
        '
        'FormIndstillinger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 614)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnFortryd)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormIndstillinger"
        Me.Text = "Indstillinger"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.trackbarTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnFortryd As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblLogo As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblKMSBrugernavn As System.Windows.Forms.Label
    Friend WithEvents lblKMSPassword As System.Windows.Forms.Label
    Friend WithEvents lblDatafordelerBrugernavn As System.Windows.Forms.Label
    Friend WithEvents lblDatafordelerPassword As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents trackbarTransparency As System.Windows.Forms.TrackBar
    Friend WithEvents lblTransparencyPercent As System.Windows.Forms.Label
    Friend WithEvents cbLogo As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents tbPrintBundMargin As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
