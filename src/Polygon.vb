''' <summary>
''' Holds an array of Punkt vertices plus a Boolean Indrering flag.
''' </summary>
Public Structure Polygon
    Dim Punkter() As Punkt
    Dim Indrering As Boolean
End Structure
