' Keeps the toolbar and the current map command in step, and supplies colour helpers.
' OpdaterKnapStatus enables the drawing tools only when Ejendom holds at least one element. Button
' click handlers go through SkiftOrdre. SkiftOrdre saves the previous command in tidlOrdre, stores
' the new command string in ordre and restyles the status label. TildelFarve gives an ID a palette
' or random colour. The RGB region converts between RGB and hue/lightness/saturation.
Imports System.Math
Partial Public Class Form1
  Inherits System.Windows.Forms.Form

#Region "globale variable"
#End Region

  'Required by the Windows Form Designer

  Private Sub OpdaterKnapStatus()
    Dim indstil As Boolean
    ' OrElse short-circuits, so Length is never read when Ejendom is Nothing; an empty array
    ' counts the same as no array.
    If (Ejendom Is Nothing OrElse Ejendom.Length = 0) Then
      indstil = False
    Else
      indstil = True
    End If

    btnGemProjekt.Enabled = indstil
    btnDelFlade.Enabled = indstil
    btnOpretSelvstaendigEjendom.Enabled = indstil
    btnOverfoerflade.Enabled = indstil
    btnPan.Enabled = indstil
    ' This button is disabled in both cases, so its state does not follow Ejendom.
    btnVejnavn.Enabled = False
    btnPlacerBygning.Enabled = indstil
    btnPlacerCentroide.Enabled = indstil
    btnPrint.Enabled = indstil
    btnRedigerEjendom.Enabled = indstil
    BtnZoomExtents.Enabled = indstil
    btnZoomInd.Enabled = indstil
    btnZoomWindow.Enabled = indstil
    btnZoomUd.Enabled = indstil
    btnZoomTastMaalforhold.Enabled = indstil
    btnOptagAfstand.Enabled = indstil
    btnFritekst.Enabled = indstil
  End Sub

  Private Sub SkiftOrdre(ByVal Ordrestreng As String)

    ' tidlOrdre is overwritten on every call. If Ordrestreng matches no case, ordre keeps its
    ' value, so both hold the same command.
    tidlOrdre = ordre

    ' The cursor is reset before the Select, so every command except pan leaves the default
    ' cursor.
    panelTegning.Cursor = Cursors.Default
    Dim font9fedet As New Font("Tahoma", 9, FontStyle.Bold)
    Dim font9 As New Font("Tahoma", 9)

    ' Some commands are stored under a different name: placercentroide becomes placercentroide1,
    ' vejnavn becomes vejnavn1 and fritekst becomes fritekst1. Callers must pass the unsuffixed
    ' name, while zoomwindow1 is passed as is. An unknown string changes neither ordre nor the
    ' label.
    Select Case Ordrestreng
      Case ""
        ordre = ""
        ToolStripStatusLabel1.Text = ""
        ToolStripStatusLabel1.Font = font9
        ToolStripStatusLabel1.ForeColor = Color.Black
        ' Only the empty command calls skrivMaalforholdIStatus, after clearing the label and
        ' restoring the normal font.
        skrivMaalforholdIStatus()
      Case "pan"
        ordre = "pan"

        ToolStripStatusLabel1.Text = "Panorér i kortet"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue
        panelTegning.Cursor = Cursors.NoMove2D
      Case "redigerejendom"
        ordre = "redigerejendom"

        ToolStripStatusLabel1.Text = "Udpeg ejendom der skal redigeres"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

      Case "overfoerfladefra"
        ordre = "overfoerfladefra"

        ToolStripStatusLabel1.Text = "Udpeg jordstykke der skal overføres til anden ejendom"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

      Case "opretejendom"
        ordre = "opretejendom"

        ToolStripStatusLabel1.Text = "Udpeg jordstykke der skal oprettes selvstændig ejendom ud fra"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

      Case "delflade1"
        ordre = "delflade1"

        ToolStripStatusLabel1.Text = "Udpeg jordstykke der skal deles i to"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

      Case "placerbygning"
        ordre = "placerbygning"

        ToolStripStatusLabel1.Text = "Udpeg placering af bygninger - udpeg eksisterende markering for at slette markering"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

      Case "optagafstand1"
        ordre = "optagafstand1"
        ToolStripStatusLabel1.Text = "Udpeg første punkt i afstand"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

      Case "placercentroide"
        ordre = "placercentroide1"

        ToolStripStatusLabel1.Text = "Udpeg jordstykke du vil placére eller fjerne tilhørende matrikelnummer for"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

      Case "print"
        ordre = "print"

        ToolStripStatusLabel1.Text = "Placér papirafgrænsning på kortet"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

      Case "zoomwindow1"
        ordre = "zoomwindow1"

        ToolStripStatusLabel1.Text = "Træk vindue"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

      Case "vejnavn"
        ordre = "vejnavn1"

        ToolStripStatusLabel1.Text = "Udpeg vej - udpeg allerede indlagt vejnavn for at slette vejnavn"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue


      Case "fritekst"
        ordre = "fritekst1"

        ToolStripStatusLabel1.Text = "Udpeg placering af fritekst - udpeg allerede indlagt fritekst for at slette eller redigere"
        ToolStripStatusLabel1.Font = font9fedet
        ToolStripStatusLabel1.ForeColor = Color.Blue

        ' Only the fritekst case rebuilds graphics and invalidates panelTegning, so the other
        ' commands trigger no repaint here.
        danGrafik()
        panelTegning.Invalidate()

    End Select
  End Sub

  Private Sub btnPlacerCentroide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPlacerCentroide.Click
    SkiftOrdre("placercentroide")
  End Sub

  Private Sub btnZoomWindow_Click(sender As Object, e As EventArgs) Handles btnZoomWindow.Click
    SkiftOrdre("zoomwindow1")
  End Sub

  ''' <summary>
  ''' Select Case compares the Object argument with the integers 0 to 11, each mapped to a fixed
  ''' colour. Any other ID gets a random colour, so the same ID above 11 may get a different colour
  ''' on each call.
  ''' </summary>
  Public Function TildelFarve(ByVal ejendomID As Object) As Color


    Dim R, G, B As Integer
    Select Case ejendomID
      Case 0
        R = 102 : G = 176 : B = 50
      Case 1
        R = 254 : G = 39 : B = 18
      Case 2
        R = 254 : G = 254 : B = 51
      Case 3
        R = 134 : G = 1 : B = 175
      Case 4
        R = 251 : G = 153 : B = 2
      Case 5
        R = 2 : G = 71 : B = 254
      Case 6
        R = 167 : G = 25 : B = 75
      Case 7
        R = 208 : G = 234 : B = 43
      Case 8
        R = 61 : G = 1 : B = 164
      Case 9
        R = 250 : G = 188 : B = 2
      Case 10
        R = 3 : G = 146 : B = 206
      Case 11
        R = 253 : G = 83 : B = 8

      Case Else
        Randomize()
        ' Rnd returns a value below 1, so Floor(Rnd*256) stays in 0..255, which is valid for
        ' FromArgb.
        R = Math.Floor(Rnd() * 256)
        G = Math.Floor(Rnd() * 256)
        B = Math.Floor(Rnd() * 256)

    End Select
    Return Color.FromArgb(R, G, B)

  End Function

  Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
    Process.Start("http://www.kortvaerktoej.example/hjaelp")
  End Sub
  Private Sub btnFritekst_Click(sender As Object, e As EventArgs) Handles btnFritekst.Click
    SkiftOrdre("fritekst")
  End Sub
  Private Sub btnVejnavn_Click(sender As Object, e As EventArgs) Handles btnVejnavn.Click
    SkiftOrdre("vejnavn")
  End Sub

#Region "RGB"

  ''' <summary>
  ''' Expects R, G and B in 0..1 and returns H in degrees (0..360) with L and S in 0..1. Example:
  ''' (1,0,0) gives max 1, min 0, L 0.5, S 1, g_dist 1, b_dist 1, so H = 0.
  ''' </summary>
  Private Sub RgbToHls(ByVal R As Double, ByVal G As Double, ByVal B As Double, ByRef H As Double, ByRef L As Double, ByRef S As Double)
    Dim max As Double
    Dim min As Double

    ' Find the minimum and maximum values of R, G, and B.
    max = R
    If (max < G) Then max = G
    If (max < B) Then max = B

    min = R
    If (min > G) Then min = G
    If (min > B) Then min = B

    ' Calculate L.
    L = (max + min) / 2

    Dim diff As Double
    diff = max - min

    ' If diff is zero, the color is gray.
    If (Abs(diff) < 0.00001) Then
      S = 0
      H = 0         ' H is really undefined.
    Else
      ' Calculate S.
      If (L <= 0.5) Then
        S = diff / (max + min)
      Else
        ' For L above 0.5 this denominator keeps S within 0..1. Example: max 1 and min 0.5 give L
        ' 0.75, diff 0.5 and S = 0.5/0.5 = 1.
        S = diff / (2 - max - min)
      End If

      ' Calculate H.
      Dim r_dist As Double
      Dim g_dist As Double
      Dim b_dist As Double

      r_dist = (max - R) / diff
      g_dist = (max - G) / diff
      b_dist = (max - B) / diff

      If (R = max) Then
        H = b_dist - g_dist
      ElseIf (G = max) Then
        H = 2 + r_dist - b_dist
      Else
        H = 4 + g_dist - r_dist
      End If

      H = H * 60
      ' The red-max branch goes negative when B exceeds G. Example: (1,0,0.5) gives H = 0.5-1 =
      ' -0.5, which is -30 after scaling and becomes 330.
      If (H < 0) Then H += 360

    End If
  End Sub

  ''' <summary>
  ''' Reverses RgbToHls. p2 and p1 are the highest and lowest channel values. Example: H 0, L 0.5, S
  ''' 1 gives p2 1 and p1 0, so R = 1, G = 0 and B = 0 (its hue -120 wraps to 240).
  ''' </summary>
  Private Sub HlsToRgb(ByVal H As Double, ByVal L As Double, ByVal S As Double, ByRef R As Double, ByRef G As Double, ByRef B As Double)
    Dim p2 As Double

    If (L <= 0.5) Then
      p2 = L * (1 + S)
    Else
      p2 = L + S - L * S
    End If

    Dim p1 As Double
    p1 = 2 * L - p2

    ' With zero saturation the hue is ignored and all three channels equal L, giving gray.
    If (S = 0) Then
      R = L
      G = L
      B = L
    Else
      R = QqhToRgb(p1, p2, H + 120)
      G = QqhToRgb(p1, p2, H)
      B = QqhToRgb(p1, p2, H - 120)
    End If
  End Sub

  Private Function QqhToRgb(ByVal q1 As Double, ByVal q2 As Double, ByVal Hue As Double) As Double
    ' Make sure Hue is between 0 and 360.
    If (Hue > 360) Then
      Hue = Hue - 360
    ElseIf (Hue < 0) Then
      Hue = Hue + 360
    End If

    ' Return R, G, or B.
    If (Hue < 60) Then
      Return q1 + (q2 - q1) * Hue / 60
    ElseIf (Hue < 180) Then
      Return q2
    ElseIf (Hue < 240) Then
      Return q1 + (q2 - q1) * (240 - Hue) / 60
    Else
      Return q1
    End If
  End Function
#End Region

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Finally makes sure the base Dispose runs even if disposing the components throws.
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

End Class
