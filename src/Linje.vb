''' <summary>
''' Holds two Punkt endpoints, integer FladeTilHoejre and FladeTilVenstre values, and an inner-ring
''' flag.
''' </summary>
Public Structure Linje
    Dim Punkt1 As Punkt
    Dim Punkt2 As Punkt
    Dim FladeTilHoejre As Integer
    Dim FladeTilVenstre As Integer
    Dim ErDelAfIndreRing As Boolean
End Structure
