''' <summary>
''' Stores a title, two URL strings, URL and URLBasis, and an integer MaksPixelStr.
''' </summary>
Public Structure WMSKald
    Dim Titel As String
    Dim URL As String
    Dim URLBasis As String
    Dim MaksPixelStr As Integer
End Structure
