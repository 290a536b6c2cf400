' Stand-in for the CAD host's automation library (MicroStationDGN), which can't be had here:
' the host's view, one plain window. A left click is a data point, a right click a reset, and
' each cursor move calls the command's Dynamics while dynamics are on.
Public Class View
    Inherits Form
    Private ReadOnly Commands As CommandState
    Friend ReadOnly Placed As New List(Of TextElement)
    Friend Preview As TextElement

    Friend Sub New(ByVal Commands As CommandState)
        Me.Commands = Commands
        ClientSize = New Size(640, 480)
        BackColor = Color.White
    End Sub

    Public Sub Redraw()
        Invalidate()
    End Sub

    Private Function ToPoint(ByVal e As MouseEventArgs) As Point3d
        Return New Point3d With {.X = e.X, .Y = ClientSize.Height - e.Y}
    End Function

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        If Commands.Dynamics Then Commands.Command.Dynamics(ToPoint(e), Me, MsdDrawingMode.msdDrawingModeTemporary)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If Commands.Command Is Nothing Then Return
        If e.Button = MouseButtons.Left Then Commands.Command.DataPoint(ToPoint(e), Me)
        If e.Button = MouseButtons.Right Then Commands.Command.Reset()
        Invalidate()
    End Sub

    ' Each placed text and, while dynamics are on, the preview: plain text standing on its
    ' origin, turned by its angle.
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim texts As New List(Of TextElement)(Placed)
        If Commands.Dynamics AndAlso Preview IsNot Nothing Then texts.Add(Preview)
        For Each element In texts
            Dim state = e.Graphics.Save()
            e.Graphics.TranslateTransform(CSng(element.Origin.X), CSng(ClientSize.Height - element.Origin.Y))
            e.Graphics.RotateTransform(CSng(-element.Angle * 180 / Math.PI))
            e.Graphics.DrawString(element.Text, Font, Brushes.Black, 0, -Font.Height)
            e.Graphics.Restore(state)
        Next
    End Sub
End Class
