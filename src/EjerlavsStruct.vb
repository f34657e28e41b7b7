''' <summary>
''' Pairs an Ejerlavsnr string with an Ejerlavsnavn string, both kept as plain text.
''' </summary>
Public Structure EjerlavsStruct
    Dim Ejerlavsnr As String
    Dim Ejerlavsnavn As String
End Structure
