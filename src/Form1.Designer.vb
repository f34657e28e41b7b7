Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnAdminEjendomme As System.Windows.Forms.Button
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOptagAfstand As System.Windows.Forms.Button
    Friend WithEvents btnZoomTastMaalforhold As System.Windows.Forms.Button
    Friend WithEvents llLaesWMSIgen As System.Windows.Forms.LinkLabel
    Friend WithEvents btnGemProjekt As System.Windows.Forms.Button
    Friend WithEvents btnAabnProjekt As System.Windows.Forms.Button
    Friend WithEvents btnPlacerCentroide As System.Windows.Forms.Button
    Friend WithEvents btnZoomWindow As System.Windows.Forms.Button
    Friend WithEvents btnVejnavn As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnFritekst As System.Windows.Forms.Button
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
End Class
