''' <summary>
''' Plain data holders with public fields and no logic: AdresseClass nests AdgangsadresseClass,
''' which nests EjerlavClass, and each nested object stays Nothing until assigned.
''' </summary>
Public Class VejnavnClass
    Public navn As String
End Class
Public Class MatrnrClass
    Public matrikelnr As String
    Public kode As String
End Class
Public Class AdresseClass
    Public adressebetegnelse As String
    Public adgangsadresse As AdgangsadresseClass
End Class
Public Class AdgangsadresseClass
    Public matrikelnr As String
    Public ejerlav As EjerlavClass
End Class
Public Class EjerlavForslagClass
    ''' <summary>
    ''' EjerlavClass is also used by AdgangsadresseClass, so both expose the same kode and navn
    ''' fields.
    ''' </summary>
    Public ejerlav As EjerlavClass
End Class
Public Class EjerlavClass
    Public kode As String
    Public navn As String
End Class
Public Class EjerClass
    Public navn As String
    Public adresse As String
End Class
