<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRedigerEjendom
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
        Me.panelFarve = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnFortryd = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbBetegnelse = New System.Windows.Forms.TextBox()
        Me.tbAdgangsadresse = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbEjernavn = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbEjeradresse = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbArealFoer = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbArealEfter = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbBetegnelse2 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LinkLabelRedigerFarve = New System.Windows.Forms.LinkLabel()
        Me.cbArealEfterCirka = New System.Windows.Forms.CheckBox()
        Me.cbPrikMoenster = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbBFEnr = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'panelFarve
        '
        Me.panelFarve.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelFarve.Location = New System.Drawing.Point(212, 15)
        Me.panelFarve.Margin = New System.Windows.Forms.Padding(4)
        Me.panelFarve.Name = "panelFarve"
        Me.panelFarve.Size = New System.Drawing.Size(67, 62)
        Me.panelFarve.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(136, 388)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 28)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnFortryd
        '
        Me.btnFortryd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnFortryd.Location = New System.Drawing.Point(244, 388)
        Me.btnFortryd.Margin = New System.Windows.Forms.Padding(4)
        Me.btnFortryd.Name = "btnFortryd"
        Me.btnFortryd.Size = New System.Drawing.Size(100, 28)
        Me.btnFortryd.TabIndex = 11
        Me.btnFortryd.Text = "Fortryd"
        Me.btnFortryd.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 118)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Ejendomsbetegnelse:"
        '
        'tbBetegnelse
        '
        Me.tbBetegnelse.Location = New System.Drawing.Point(164, 114)
        Me.tbBetegnelse.Margin = New System.Windows.Forms.Padding(4)
        Me.tbBetegnelse.Name = "tbBetegnelse"
        Me.tbBetegnelse.Size = New System.Drawing.Size(297, 22)
        Me.tbBetegnelse.TabIndex = 1
        '
        'tbAdgangsadresse
        '
        Me.tbAdgangsadresse.Location = New System.Drawing.Point(164, 210)
        Me.tbAdgangsadresse.Margin = New System.Windows.Forms.Padding(4)
        Me.tbAdgangsadresse.Name = "tbAdgangsadresse"
        Me.tbAdgangsadresse.Size = New System.Drawing.Size(297, 22)
        Me.tbAdgangsadresse.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 214)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 17)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Adgangsadresse:"
        '
        'tbEjernavn
        '
        Me.tbEjernavn.Location = New System.Drawing.Point(164, 242)
        Me.tbEjernavn.Margin = New System.Windows.Forms.Padding(4)
        Me.tbEjernavn.Name = "tbEjernavn"
        Me.tbEjernavn.Size = New System.Drawing.Size(297, 22)
        Me.tbEjernavn.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 246)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 17)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Ejernavn:"
        '
        'tbEjeradresse
        '
        Me.tbEjeradresse.Location = New System.Drawing.Point(164, 274)
        Me.tbEjeradresse.Margin = New System.Windows.Forms.Padding(4)
        Me.tbEjeradresse.Name = "tbEjeradresse"
        Me.tbEjeradresse.Size = New System.Drawing.Size(297, 22)
        Me.tbEjeradresse.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 278)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 17)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Ejeradresse:"
        '
        'tbArealFoer
        '
        Me.tbArealFoer.Location = New System.Drawing.Point(164, 306)
        Me.tbArealFoer.Margin = New System.Windows.Forms.Padding(4)
        Me.tbArealFoer.Name = "tbArealFoer"
        Me.tbArealFoer.Size = New System.Drawing.Size(71, 22)
        Me.tbArealFoer.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 310)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 17)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Areal før:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(244, 310)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 17)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "m²"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(244, 342)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 17)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "m²"
        '
        'tbArealEfter
        '
        Me.tbArealEfter.Location = New System.Drawing.Point(164, 338)
        Me.tbArealEfter.Margin = New System.Windows.Forms.Padding(4)
        Me.tbArealEfter.Name = "tbArealEfter"
        Me.tbArealEfter.Size = New System.Drawing.Size(71, 22)
        Me.tbArealEfter.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 342)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 17)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Areal efter:"
        '
        'tbBetegnelse2
        '
        Me.tbBetegnelse2.Location = New System.Drawing.Point(164, 146)
        Me.tbBetegnelse2.Margin = New System.Windows.Forms.Padding(4)
        Me.tbBetegnelse2.Name = "tbBetegnelse2"
        Me.tbBetegnelse2.Size = New System.Drawing.Size(297, 22)
        Me.tbBetegnelse2.TabIndex = 2
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 150)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(156, 17)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Ejendomsbetegnelse 2:"
        '
        'LinkLabelRedigerFarve
        '
        Me.LinkLabelRedigerFarve.AutoSize = True
        Me.LinkLabelRedigerFarve.Location = New System.Drawing.Point(199, 80)
        Me.LinkLabelRedigerFarve.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelRedigerFarve.Name = "LinkLabelRedigerFarve"
        Me.LinkLabelRedigerFarve.Size = New System.Drawing.Size(94, 17)
        Me.LinkLabelRedigerFarve.TabIndex = 18
        Me.LinkLabelRedigerFarve.TabStop = True
        Me.LinkLabelRedigerFarve.Text = "Redigér farve"
        '
        'cbArealEfterCirka
        '
        Me.cbArealEfterCirka.AutoSize = True
        Me.cbArealEfterCirka.Location = New System.Drawing.Point(283, 341)
        Me.cbArealEfterCirka.Margin = New System.Windows.Forms.Padding(4)
        Me.cbArealEfterCirka.Name = "cbArealEfterCirka"
        Me.cbArealEfterCirka.Size = New System.Drawing.Size(179, 21)
        Me.cbArealEfterCirka.TabIndex = 9
        Me.cbArealEfterCirka.Text = "Arealet er et cirka-areal"
        Me.cbArealEfterCirka.UseVisualStyleBackColor = True
        '
        'cbPrikMoenster
        '
        Me.cbPrikMoenster.AutoSize = True
        Me.cbPrikMoenster.Location = New System.Drawing.Point(308, 39)
        Me.cbPrikMoenster.Margin = New System.Windows.Forms.Padding(4)
        Me.cbPrikMoenster.Name = "cbPrikMoenster"
        Me.cbPrikMoenster.Size = New System.Drawing.Size(105, 21)
        Me.cbPrikMoenster.TabIndex = 20
        Me.cbPrikMoenster.Text = "Prikmønster"
        Me.cbPrikMoenster.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 182)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 17)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "BFE ejendomsnr.:"
        '
        'tbBFEnr
        '
        Me.tbBFEnr.Enabled = False
        Me.tbBFEnr.Location = New System.Drawing.Point(164, 178)
        Me.tbBFEnr.Margin = New System.Windows.Forms.Padding(4)
        Me.tbBFEnr.Name = "tbBFEnr"
        Me.tbBFEnr.Size = New System.Drawing.Size(297, 22)
        Me.tbBFEnr.TabIndex = 3
        '
        'FormRedigerEjendom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 452)
        Me.Controls.Add(Me.cbPrikMoenster)
        Me.Controls.Add(Me.cbArealEfterCirka)
        Me.Controls.Add(Me.LinkLabelRedigerFarve)
        Me.Controls.Add(Me.tbBFEnr)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.tbBetegnelse2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbArealEfter)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tbArealFoer)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbEjeradresse)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbEjernavn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbAdgangsadresse)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbBetegnelse)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnFortryd)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.panelFarve)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRedigerEjendom"
        Me.Text = "FormRedigerEjendom"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents panelFarve As Panel
    Friend WithEvents btnOK As Button
    Friend WithEvents btnFortryd As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents tbBetegnelse As TextBox
    Friend WithEvents tbAdgangsadresse As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents tbEjernavn As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents tbEjeradresse As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents tbArealFoer As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents tbArealEfter As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents tbBetegnelse2 As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents LinkLabelRedigerFarve As LinkLabel
    Friend WithEvents cbArealEfterCirka As CheckBox
    Friend WithEvents cbPrikMoenster As CheckBox
    Friend WithEvents Label10 As Label
    Friend WithEvents tbBFEnr As TextBox
End Class
