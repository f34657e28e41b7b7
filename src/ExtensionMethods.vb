' Adds extension helpers that join a heading to text, remove case-insensitive duplicates from a
' string list, and sort points by an angle measured around their mean point. Ordnet works on a
' copy, so the input list keeps its order.
Imports System.Runtime.CompilerServices

Public Module ExtensionMethods
    ''' <summary>
    ''' Returns whichever part is non-empty, or else heading, blank line and content; for example,
    ''' content "abc" with heading "H" gives "H", two line breaks, then "abc".
    ''' </summary>
    <Extension>
    Public Function Indholdet(ByVal EksisterendeIndhold As String, Optional ByVal Overskrift As String = "") As String
        Return If(Overskrift = "", EksisterendeIndhold, If(EksisterendeIndhold = "", Overskrift, Overskrift & vbCrLf & vbCrLf & EksisterendeIndhold))
    End Function
    ''' <summary>
    ''' The sorted list compares keys case-insensitively in the current culture, so a later spelling
    ''' overwrites the stored value. ByRef then swaps in a new sorted list, so {"b","A","a"} becomes
    ''' {"a","b"}.
    ''' </summary>
    <Extension>
    Public Sub FjernDubletter(ByRef Liste As List(Of String))
        Dim lstCaseInsens As New Generic.SortedList(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
        For Each element In Liste
            lstCaseInsens(element) = element
        Next
        Liste = lstCaseInsens.Values.ToList
    End Sub
    <Extension>
    Public Function Ordnet(ByVal KoordinatListe As List(Of Punkt), ondsretning As Boolean) As List(Of Punkt)
        Dim Xsum As Double = 0
        Dim Ysum As Double = 0
        For Each element In KoordinatListe
            Xsum += element.X
            Ysum += element.Y
        Next
        ' An empty list divides by zero in Double arithmetic and gives NaN rather than an
        ' exception; the loops then skip and an empty list is returned.
        Dim XMid As Double = Xsum / KoordinatListe.Count
        Dim YMid As Double = Ysum / KoordinatListe.Count
        Dim pktLst As New List(Of Punkt)
        For Each element In KoordinatListe
            pktLst.Add(element)
        Next
        For i = 0 To pktLst.Count - 1
            Dim element As Punkt = pktLst(i)
            element.R = Math.Sqrt((element.X - XMid) ^ 2 + (element.Y - YMid) ^ 2)
            Dim Bredde As Double = element.X - XMid
            Dim Hoejde As Double = element.Y - YMid
            ' A Hoejde of zero makes the division infinite or NaN rather than raising an error.
            element.V = -1 * Math.Atan(Bredde / Hoejde)
            ' With dx=1 and dy=1 the arctangent term is −π/4, which becomes 7π/4 when the flag is
            ' True and stays −π/4 otherwise.
            If ondsretning Then
                If element.V < 0 Then 'I 4. kvadrant
                    element.V += 2 * Math.PI
                End If
            Else ' Uændret retning (URO)
                If element.V >= 0 Then 'I 1. kvadrant
                    element.V -= 2 * Math.PI
                End If
            End If
            If element.Y - YMid < 0 Then 'I 3. eller 4. kvadrant
                element.V += Math.PI
            End If
            pktLst(i) = element
        Next
        Dim ordnetListe As List(Of Punkt) = pktLst.OrderBy(Function(x) x.V).ToList
        Return ordnetListe
    End Function
End Module
