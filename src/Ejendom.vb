''' <summary>
''' Holds one record: an integer BFE number, a Jordstykke array, a fill Color with a dot-pattern
''' flag, address and owner strings, two integer areas with an approximation flag, and two label
''' strings.
''' </summary>
Public Structure Ejendom   'Hoveddatastruktur
    Dim BFEEjendomsnummer As Integer
    Dim Jordstykke() As Jordstykke
    Dim FladeFarve As Color
    Dim PrikMoenster As Boolean
    Dim Adgangsadresse As String
    Dim Ejernavn As String
    Dim Ejeradresse As String
    Dim ArealFoer As Integer
    Dim ArealEfter As Integer
    Dim ArealEfterCirka As Boolean
    Dim Betegnelse As String
    Dim Betegnelse2 As String
End Structure
