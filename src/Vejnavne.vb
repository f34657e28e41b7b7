''' <summary>
''' Pairs one Vejnavn string with an array of Punkt values for that name.
''' </summary>
Public Structure Vejnavne
    Dim Vejnavn As String
    Dim Punkter() As Punkt
End Structure
