''' <summary>
''' Edits one property record taken from Form1 at Form1.aktuelEjendomid. Load copies the record into
''' the controls and the caption, and OK copies the controls back. The record is stored in Form1's
''' Ejendom collection again only when both area boxes hold numbers. A shared colour routine,
''' reached from the panel or the link label, writes the colour to the record as soon as the dialog
''' is confirmed.
''' </summary>
Public Class FormRedigerEjendom
    Public ejendomid As Integer
    Dim ejendom As Ejendom

    Private Sub FormRedigerEjendom_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' btnOK and RedigerFarve both use this field, which stays Nothing until Load has run.
        ejendom = Form1.Ejendom(Form1.aktuelEjendomid)
        Me.Text = ejendom.Betegnelse
        Me.panelFarve.BackColor = ejendom.FladeFarve
        Me.cbPrikMoenster.Checked = ejendom.PrikMoenster
        Me.tbArealFoer.Text = ejendom.ArealFoer.ToString
        Me.tbArealEfter.Text = ejendom.ArealEfter.ToString
        Me.cbArealEfterCirka.Checked = ejendom.ArealEfterCirka
        Me.tbBetegnelse.Text = ejendom.Betegnelse
        Me.tbBetegnelse2.Text = ejendom.Betegnelse2
        Me.tbAdgangsadresse.Text = ejendom.Adgangsadresse
        Me.tbEjernavn.Text = ejendom.Ejernavn
        Me.tbEjeradresse.Text = ejendom.Ejeradresse
        Me.tbBFEnr.Text = ejendom.BFEEjendomsnummer
    End Sub


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim boolOK As Boolean = True

        ' CInt rounds a fractional entry to the nearest even whole number, so with a point as
        ' decimal separator "2.5" becomes 2.
        If IsNumeric(Me.tbArealFoer.Text) Then
            ejendom.ArealFoer = CInt(Me.tbArealFoer.Text)
        Else
            MsgBox(Me.tbArealFoer.Text & " kunne ikke omsættes til et helt tal")
            boolOK = False
        End If

        If IsNumeric(Me.tbArealEfter.Text) Then
            ejendom.ArealEfter = CInt(Me.tbArealEfter.Text)
        Else
            MsgBox(Me.tbArealEfter.Text & " kunne ikke omsættes til et helt tal")
            boolOK = False
        End If

        ' The text and checkbox values are copied whatever the area checks gave; boolOK only
        ' governs the store into Form1 below.
        ejendom.Betegnelse = Me.tbBetegnelse.Text
        ejendom.Betegnelse2 = Me.tbBetegnelse2.Text
        ejendom.Adgangsadresse = Me.tbAdgangsadresse.Text
        ejendom.Ejernavn = Me.tbEjernavn.Text
        ejendom.Ejeradresse = Me.tbEjeradresse.Text
        ejendom.ArealEfterCirka = Me.cbArealEfterCirka.Checked
        ejendom.PrikMoenster = Me.cbPrikMoenster.Checked

        If boolOK Then
            Form1.Ejendom(Form1.aktuelEjendomid) = ejendom
        End If


    End Sub

    Private Sub panelFarve_Click(sender As Object, e As EventArgs) Handles panelFarve.Click
        RedigerFarve()
    End Sub

    Private Sub LinkLabelRedigerFarve_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelRedigerFarve.LinkClicked
        RedigerFarve()
    End Sub

    Private Sub RedigerFarve()
        Dim myColorDialog As New ColorDialog

        If myColorDialog.ShowDialog() = DialogResult.OK Then
            Me.panelFarve.BackColor = myColorDialog.Color
            ejendom.FladeFarve = Me.panelFarve.BackColor
        End If

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub
End Class
