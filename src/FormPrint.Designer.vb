<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrint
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbMaalforhold = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbPapirlayout = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbAnledning = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbUnderskriver = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbJnr = New System.Windows.Forms.TextBox()
        Me.btnFortryd = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.linklblUdskriftskvalitet = New System.Windows.Forms.LinkLabel()
        Me.nupUdskriftskvalitet = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbUdskrivMatrikelnumre = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.rbArealHA = New System.Windows.Forms.RadioButton()
        Me.rbArealM2 = New System.Windows.Forms.RadioButton()
        Me.cbKorthovedHoejreSide = New System.Windows.Forms.CheckBox()
        CType(Me.nupUdskriftskvalitet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Målforhold: 1:"
        '
        'cbMaalforhold
        '
        Me.cbMaalforhold.FormattingEnabled = True
        Me.cbMaalforhold.Items.AddRange(New Object() {"10000", "25000"})
        Me.cbMaalforhold.Location = New System.Drawing.Point(106, 20)
        Me.cbMaalforhold.Name = "cbMaalforhold"
        Me.cbMaalforhold.Size = New System.Drawing.Size(85, 21)
        Me.cbMaalforhold.TabIndex = 1
        Me.cbMaalforhold.Text = "25000"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(197, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Papirlayout:"
        '
        'cbPapirlayout
        '
        Me.cbPapirlayout.FormattingEnabled = True
        Me.cbPapirlayout.Items.AddRange(New Object() {"A1 stående", "A1 liggende", "A2 stående", "A2 liggende", "A3 stående", "A3 liggende", "A4 stående"})
        Me.cbPapirlayout.Location = New System.Drawing.Point(284, 20)
        Me.cbPapirlayout.Name = "cbPapirlayout"
        Me.cbPapirlayout.Size = New System.Drawing.Size(85, 21)
        Me.cbPapirlayout.TabIndex = 2
        Me.cbPapirlayout.Text = "A4 stående"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(109, 245)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 20
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Anledning:"
        '
        'tbAnledning
        '
        Me.tbAnledning.Location = New System.Drawing.Point(106, 47)
        Me.tbAnledning.Name = "tbAnledning"
        Me.tbAnledning.Size = New System.Drawing.Size(263, 20)
        Me.tbAnledning.TabIndex = 3
        Me.tbAnledning.Text = "arealoverførsel"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 76)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Underskriver:"
        '
        'cbUnderskriver
        '
        Me.cbUnderskriver.FormattingEnabled = True
        Me.cbUnderskriver.Location = New System.Drawing.Point(106, 73)
        Me.cbUnderskriver.Name = "cbUnderskriver"
        Me.cbUnderskriver.Size = New System.Drawing.Size(263, 21)
        Me.cbUnderskriver.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Jnr.:"
        '
        'tbJnr
        '
        Me.tbJnr.Location = New System.Drawing.Point(106, 100)
        Me.tbJnr.Name = "tbJnr"
        Me.tbJnr.Size = New System.Drawing.Size(78, 20)
        Me.tbJnr.TabIndex = 5
        '
        'btnFortryd
        '
        Me.btnFortryd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnFortryd.Location = New System.Drawing.Point(190, 245)
        Me.btnFortryd.Name = "btnFortryd"
        Me.btnFortryd.Size = New System.Drawing.Size(75, 23)
        Me.btnFortryd.TabIndex = 21
        Me.btnFortryd.Text = "Fortryd"
        Me.btnFortryd.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(197, 103)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Udskriftskvalitet:"
        '
        'linklblUdskriftskvalitet
        '
        Me.linklblUdskriftskvalitet.AutoSize = True
        Me.linklblUdskriftskvalitet.Location = New System.Drawing.Point(298, 103)
        Me.linklblUdskriftskvalitet.Name = "linklblUdskriftskvalitet"
        Me.linklblUdskriftskvalitet.Size = New System.Drawing.Size(13, 13)
        Me.linklblUdskriftskvalitet.TabIndex = 6
        Me.linklblUdskriftskvalitet.TabStop = True
        Me.linklblUdskriftskvalitet.Text = "?"
        '
        'nupUdskriftskvalitet
        '
        Me.nupUdskriftskvalitet.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nupUdskriftskvalitet.Location = New System.Drawing.Point(317, 100)
        Me.nupUdskriftskvalitet.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nupUdskriftskvalitet.Name = "nupUdskriftskvalitet"
        Me.nupUdskriftskvalitet.Size = New System.Drawing.Size(52, 20)
        Me.nupUdskriftskvalitet.TabIndex = 7
        Me.nupUdskriftskvalitet.Tag = ""
        Me.nupUdskriftskvalitet.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(367, 103)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(15, 13)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "%"
        '
        'cbUdskrivMatrikelnumre
        '
        Me.cbUdskrivMatrikelnumre.AutoSize = True
        Me.cbUdskrivMatrikelnumre.Checked = True
        Me.cbUdskrivMatrikelnumre.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbUdskrivMatrikelnumre.Location = New System.Drawing.Point(106, 126)
        Me.cbUdskrivMatrikelnumre.Name = "cbUdskrivMatrikelnumre"
        Me.cbUdskrivMatrikelnumre.Size = New System.Drawing.Size(130, 17)
        Me.cbUdskrivMatrikelnumre.TabIndex = 8
        Me.cbUdskrivMatrikelnumre.Text = "Udskriv matrikelnumre"
        Me.cbUdskrivMatrikelnumre.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 188)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(91, 13)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Enhed for arealer:"
        '
        'rbArealHA
        '
        Me.rbArealHA.AutoSize = True
        Me.rbArealHA.Checked = True
        Me.rbArealHA.Location = New System.Drawing.Point(106, 186)
        Me.rbArealHA.Name = "rbArealHA"
        Me.rbArealHA.Size = New System.Drawing.Size(158, 17)
        Me.rbArealHA.TabIndex = 10
        Me.rbArealHA.TabStop = True
        Me.rbArealHA.Text = "Hektar med 2 decimaler (ha)"
        Me.rbArealHA.UseVisualStyleBackColor = True
        '
        'rbArealM2
        '
        Me.rbArealM2.AutoSize = True
        Me.rbArealM2.Location = New System.Drawing.Point(106, 209)
        Me.rbArealM2.Name = "rbArealM2"
        Me.rbArealM2.Size = New System.Drawing.Size(108, 17)
        Me.rbArealM2.TabIndex = 11
        Me.rbArealM2.TabStop = True
        Me.rbArealM2.Text = "Kvadratmeter (m²)"
        Me.rbArealM2.UseVisualStyleBackColor = True
        '
        'cbKorthovedHoejreSide
        '
        Me.cbKorthovedHoejreSide.AutoSize = True
        Me.cbKorthovedHoejreSide.Location = New System.Drawing.Point(106, 149)
        Me.cbKorthovedHoejreSide.Name = "cbKorthovedHoejreSide"
        Me.cbKorthovedHoejreSide.Size = New System.Drawing.Size(166, 17)
        Me.cbKorthovedHoejreSide.TabIndex = 9
        Me.cbKorthovedHoejreSide.Text = "Udskriv korthoved i højre side"
        Me.cbKorthovedHoejreSide.UseVisualStyleBackColor = True
        '
        'FormPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(383, 285)
        Me.Controls.Add(Me.cbKorthovedHoejreSide)
        Me.Controls.Add(Me.rbArealM2)
        Me.Controls.Add(Me.rbArealHA)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cbUdskrivMatrikelnumre)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.nupUdskriftskvalitet)
        Me.Controls.Add(Me.linklblUdskriftskvalitet)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnFortryd)
        Me.Controls.Add(Me.tbJnr)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbUnderskriver)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tbAnledning)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cbPapirlayout)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbMaalforhold)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPrint"
        Me.Text = "Print"
        CType(Me.nupUdskriftskvalitet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents cbMaalforhold As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cbPapirlayout As ComboBox
    Friend WithEvents btnOK As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents tbAnledning As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cbUnderskriver As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents tbJnr As TextBox
    Friend WithEvents btnFortryd As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents linklblUdskriftskvalitet As LinkLabel
    Friend WithEvents nupUdskriftskvalitet As NumericUpDown
    Friend WithEvents Label7 As Label
    Friend WithEvents cbUdskrivMatrikelnumre As CheckBox
    Friend WithEvents Label8 As Label
    Friend WithEvents rbArealHA As RadioButton
    Friend WithEvents rbArealM2 As RadioButton
    Friend WithEvents cbKorthovedHoejreSide As CheckBox
End Class
