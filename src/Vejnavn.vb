''' <summary>
''' Pairs a name string with one Punkt and a Double Retning value.
''' </summary>
Public Structure Vejnavn
    Dim Navn As String
    Dim Punkt As Punkt
    Dim Retning As Double
End Structure
