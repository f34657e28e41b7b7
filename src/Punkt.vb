''' <summary>
''' Splits a point's position relative to a line into a distance along the line and a distance
''' across it. DALDOL.Beregn takes the point and the line's start and end. It gets the line's
''' direction and length, then the point's direction and distance from the start, and rotates the
''' point into the line's frame. DAL and DOL hold results only after Beregn runs.
''' </summary>
Public Structure Punkt
    Public N, E As Double
    ''' <summary>
    ''' Distance and direction from the centre of a point list, as ExtensionMethods.Ordnet sets them.
    ''' </summary>
    Public R, V As Double
    ''' <summary>
    ''' X is the easting and Y the northing, the order DALDOL.Beregn gets them in.
    ''' </summary>
    Public ReadOnly Property X As Double
        Get
            Return E
        End Get
    End Property
    Public ReadOnly Property Y As Double
        Get
            Return N
        End Get
    End Property
    Public Sub New(Easting As Double, Northing As Double)
        N = Northing
        E = Easting
    End Sub
End Structure

Public Class DALDOL
    Public DAL, DOL As Double
    Public Linjedist, Linjeretning As Double
    Private Punktdist, Punktretning As Double

    Private Function CalcDist(dY As Double, dX As Double) As Double
        Return (Math.Sqrt((dY ^ 2 + dX ^ 2)))
    End Function

    ''' <summary>
    ''' Returns the angle from positive X towards positive Y, from 0 up to below 2π. When both
    ''' differences are zero no branch matches and the result stays 0. Example: dX = -1 and dY = 1
    ''' gives Atan(-1) + π = 3π/4.
    ''' </summary>
    Private Function CalcRetning(dY As Double, dX As Double) As Double
        Dim Retning As Double = 0.0
        If dX > 0 And dY = 0 Then Retning = 0
        If dX = 0 And dY > 0 Then Retning = Math.PI / 2
        If dX < 0 And dY = 0 Then Retning = Math.PI
        If dX = 0 And dY < 0 Then Retning = Math.PI * 1.5
        If dX > 0 And dY > 0 Then Retning = Math.Atan(dY / dX)
        If dX < 0 And dY > 0 Then Retning = Math.Atan(dY / dX) + Math.PI
        If dX < 0 And dY < 0 Then Retning = Math.Atan(dY / dX) + Math.PI
        If dX > 0 And dY < 0 Then Retning = Math.Atan(dY / dX) + Math.PI * 2
        Return Retning
    End Function

    Public Sub Beregn(Y As Double, X As Double, Y1 As Double, X1 As Double, Y2 As Double, X2 As Double)
        Dim dY As Double = Y2 - Y1
        Dim dX As Double = X2 - X1

        Linjeretning = CalcRetning(dY, dX)
        Linjedist = CalcDist(dY, dX)

        dY = Y - Y1
        dX = X - X1
        Punktretning = CalcRetning(dY, dX)
        Punktdist = CalcDist(dY, dX)

        Dim Retning As Double = Punktretning - Linjeretning

        DAL = Punktdist * Math.Cos(Retning)
        ' The sine is negated. For a line along X from (0,0) to X = 1, a point at Y = 1 gives
        ' Retning π/2, DAL 0 and DOL -1.
        DOL = Punktdist * -Math.Sin(Retning)
    End Sub
End Class
