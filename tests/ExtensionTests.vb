Imports Oversigtskort

''' <summary>J23: the public extensions.</summary>
Public Class ExtensionTests
    <Fact>
    Public Sub J23_IndholdetPutsTheHeadingAboveTheContent()
        ' A heading is set above the text with one blank line between. With no heading the text
        ' stands alone, and with empty text only the heading is left.
        Assert.Equal("A" & vbCrLf & vbCrLf & "B", "B".Indholdet("A"))
        Assert.Equal("B", "B".Indholdet())
        Assert.Equal("A", "".Indholdet("A"))
    End Sub

    <Fact>
    Public Sub J23_FjernDubletterSortsAndKeepsTheLastSpelling()
        ' Duplicates are matched without regard to case, and the later spelling wins: "a" replaces
        ' "A" and "B" replaces "b". The result is then sorted, giving a, B, c.
        Dim liste As New List(Of String) From {"b", "A", "c", "a", "B"}
        liste.FjernDubletter()
        Assert.Equal({"a", "B", "c"}, liste)
    End Sub

    <Fact>
    Public Sub J23_OrdnetSortsByDirectionFromTheCentre()
        Dim punkter As New List(Of Punkt) From {New Punkt(1, 1), New Punkt(-1, 1), New Punkt(-1, -1), New Punkt(1, -1)}
        Dim med = punkter.Ordnet(True)
        ' The four points lie around the origin, so each is √2 from the centre.
        Assert.Equal({Math.Sqrt(2), Math.Sqrt(2), Math.Sqrt(2), Math.Sqrt(2)}, med.Select(Function(p) p.R))
        Assert.Equal(med.Select(Function(p) p.V).OrderBy(Function(v) v), med.Select(Function(p) p.V))
        ' Clockwise, the first point is (-1, 1), and its direction is π/4.
        Assert.Equal(-1.0, med(0).E)
        Assert.Equal(1.0, med(0).N)
        Assert.Equal(Math.PI / 4, med(0).V, 9)
        ' Against the clock, a direction of zero or more is turned a whole circle back.
        Dim modUret = punkter.Ordnet(False)
        ' (-1, 1) has direction π/4 ≥ 0, so counter-clockwise it becomes π/4 − 2π ≈ −5.50.
        Assert.Equal(Math.PI / 4 - 2 * Math.PI, modUret.Single(Function(p) p.E = -1 AndAlso p.N = 1).V, 9)
        Assert.Equal(1.0, punkter(0).E) ' the input keeps its order
    End Sub
End Class
