''' <summary>
''' Holds an integer area, string matrikel and ejerlav fields, a Polygon array, an integer origin
''' id, two Punkt positions and a Faelleslod flag.
''' </summary>
Public Structure Jordstykke
    Dim Areal As Integer
    Dim Matrikelnr As String
    Dim Ejerlavsnavn As String
    Dim Ejerlavsnr As String
    Dim Polygon() As Polygon
    Dim OprindeligEjendomID As Integer
    Dim Centroide As Punkt
    Dim Centroidehenvisning As Punkt
    Dim Faelleslod As Boolean
End Structure
