''' <summary>
''' Holds a text string together with the Punkt where it is placed and an integer FontStr.
''' </summary>
Public Structure Fritekst
    Dim Tekst As String
    Dim Punkt As Punkt
    Dim FontStr As Integer
End Structure
