' Stand-in for the CAD host's automation library (MicroStationDGN), which can't be had here:
' the command interface the host calls, points, and the text element it places and previews.
Public Interface IPrimitiveCommandEvents
    Sub Cleanup()
    Sub DataPoint(ByRef Point As Point3d, ByVal View As View)
    Sub Dynamics(ByRef Point As Point3d, ByVal View As View, ByVal DrawMode As MsdDrawingMode)
    Sub Keyin(ByVal Keyin As String)
    Sub Reset()
    Sub Start()
End Interface

Public Enum MsdDrawingMode
    msdDrawingModeTemporary = 1
End Enum

' A point in view units: X right, Y up.
Public Structure Point3d
    Public X, Y, Z As Double
End Structure

Public Structure Matrix3d
    Public XX, YY, ZZ As Double
End Structure

Public Class Element
End Class

Public Class TextElement
    Inherits Element
    Friend Text, Style As String
    Friend Origin As Point3d
    Friend Angle As Double
    Friend ViewWindow As View

    ' Turns the text by AngleZ (radians) about the pivot in the view's plane.
    Public Sub Rotate(ByRef Pivot As Point3d, ByVal AngleX As Double, ByVal AngleY As Double, ByVal AngleZ As Double)
        Dim dx = Origin.X - Pivot.X, dy = Origin.Y - Pivot.Y
        Origin.X = Pivot.X + dx * Math.Cos(AngleZ) - dy * Math.Sin(AngleZ)
        Origin.Y = Pivot.Y + dx * Math.Sin(AngleZ) + dy * Math.Cos(AngleZ)
        Angle += AngleZ
    End Sub

    ' Shows the text in the view as the preview.
    Public Sub Redraw(ByVal DrawMode As MsdDrawingMode)
        ViewWindow.Preview = Me
        ViewWindow.Invalidate()
    End Sub
End Class
