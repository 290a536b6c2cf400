''' <summary>
''' A form that keeps a history of text strings and places the chosen string as a text element in
''' the running MicroStation session. On load it fills the combo box from saved settings and lists
''' the design file's text styles; closing the form saves the history and the window size. Clicking
''' Execute records the text in SelectKeyword and registers this form as the primitive command's
''' event handler. The host then calls Start, then Dynamics to preview on each cursor move, then
''' DataPoint to place the text. Reset hands control back to the default command.
''' </summary>
Public Class Main
    Implements MicroStationDGN.IPrimitiveCommandEvents
    ''' <summary>
    ''' History cap: once the list holds 5000 entries, StartText drops the entry at index 4999
    ''' before inserting the new text at the top.
    ''' </summary>
    Const MAX_ITEMS As Integer = 5000
    Dim MSApp As MicroStationDGN.Application
    Dim DynaText As MicroStationDGN.TextElement
    ''' <summary>
    ''' Captured when placement starts, so editing the combo box during placement does not change
    ''' the text being previewed or placed.
    ''' </summary>
    Dim SelectKeyword As String = String.Empty

    '起動時処理
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strAry(0) As String
        Dim i As Integer = 0
        MSApp = New MicroStationDGN.Application

        ' If the host is not visible, the program warns, quits the application object and ends the
        ' whole program.
        If MSApp.Visible = False Then
            MessageBox.Show("Bentley製ソフトを先に起動してください。", "処理の中止", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            MSApp.Quit()
            End
        End If

        ' The array is resized to the exact keyword count before CopyTo; with 3 saved keywords it
        ' gets 3 slots.
        Array.Resize(strAry, My.Settings.Keyword.Count)
        My.Settings.Keyword.CopyTo(strAry, 0)
        cboText.AutoCompleteCustomSource.AddRange(strAry)
        cboText.Items.AddRange(strAry)

        ' The TextStyles collection is indexed from 1, so the loop runs from 1 to Count.
        For i = 1 To MSApp.ActiveDesignFile.TextStyles.Count
            cboTextStyle.Items.Add(MSApp.ActiveDesignFile.TextStyles(i).Name)
        Next i
        cboTextStyle.Text = MSApp.ActiveSettings.TextStyle.Name
        Me.Size = My.Settings.MainSize
        nudAngle.DecimalPlaces = MSApp.ActiveSettings.AngleAccuracy
    End Sub

    '終了時処理
    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting()
    End Sub

    '設定の保存処理
    Private Sub SaveSetting()
        Dim strAry(0) As String

        Array.Resize(strAry, cboText.AutoCompleteCustomSource.Count)
        ' Clearing first makes the saved list an exact copy of the autocomplete source instead of
        ' adding to the old entries.
        My.Settings.Keyword.Clear()
        cboText.AutoCompleteCustomSource.CopyTo(strAry, 0)
        My.Settings.Keyword.AddRange(strAry)
        ' The form is restored to normal first so that a maximized or minimized size is not stored
        ' as the window size.
        Me.WindowState = FormWindowState.Normal
        My.Settings.MainSize = Me.Size
        My.Settings.Save()
    End Sub

    Private Sub cboTextStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTextStyle.SelectedIndexChanged
        MSApp.ActiveSettings.TextStyle = MSApp.ActiveDesignFile.TextStyles(cboTextStyle.Text)
    End Sub

    Private Sub Main_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Dim dblAngle As Double = 0.0

        Try
            cboTextStyle.Text = MSApp.ActiveSettings.TextStyle.Name
            ' Resyncs the form with settings that may have changed in the host. Radians become
            ' degrees, and negatives are wrapped, e.g. -π/2 gives -90, then 270. Any failure saves
            ' the settings and ends the program.
            dblAngle = MSApp.ActiveSettings.Angle / Math.PI * 180
            If dblAngle < 0 Then
                dblAngle = 360 + dblAngle
            End If
            nudAngle.Value = CType(dblAngle, Decimal)
        Catch ex As Exception
            SaveSetting()
            End
        End Try
    End Sub

    Private Sub cmiDeleteText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiDeleteText.Click
        Dim intSelect As Integer = 0
        Dim strItem As String = String.Empty

        If cboText.Text.Length = 0 Then Exit Sub
        ' Deletion happens only on an exact match, and the item's own string is used to remove the
        ' matching autocomplete entry.
        intSelect = cboText.FindStringExact(cboText.Text)
        If intSelect < 0 Then Exit Sub

        strItem = cboText.Items(intSelect).ToString()
        cboText.Items.RemoveAt(intSelect)
        cboText.AutoCompleteCustomSource.Remove(strItem)
    End Sub

    Private Sub cmiSortText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiSortText.Click
        cboText.Sorted = True
    End Sub

    Private Sub cmiRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiRefresh.Click
        Me.Refresh()
        cboText.Focus()
    End Sub

    Private Sub cmiDeleteHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiDeleteHistory.Click
        cboText.Items.Clear()
        cboText.AutoCompleteCustomSource.Clear()
    End Sub

    Private Sub nudAngle_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudAngle.ValueChanged
        ' 360 wraps to 0, which fires this handler again and writes 0. Degrees are then converted,
        ' e.g. 90 becomes π/2 radians.
        If nudAngle.Value = 360 Then
            nudAngle.Value = 0
        End If
        MSApp.ActiveSettings.Angle = Math.PI / 180 * Convert.ToDouble(nudAngle.Value)
    End Sub

    Private Sub Main_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        Dim strManual As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Torisetsu.pdf")
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' Mono's Process.Start finds xdg-open for a document but never starts it, so the
                ' manual is handed to xdg-open here.
                System.Diagnostics.Process.Start("xdg-open", """" & strManual & """")
            Else
                System.Diagnostics.Process.Start(strManual)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click
        StartText()
    End Sub

    Private Sub StartText()
        If cboText.Text.Length <= 0 Then Exit Sub

        If cboText.Items.Count >= MAX_ITEMS Then
            cboText.Items.Remove(cboText.AutoCompleteCustomSource.Item(MAX_ITEMS - 1))
            cboText.AutoCompleteCustomSource.RemoveAt(MAX_ITEMS - 1)
        End If
        ' Text is added only if it is not already listed, and it goes to the top of both the Items
        ' list and the autocomplete source.
        If cboText.FindStringExact(cboText.Text) < 0 Then
            cboText.Items.Insert(0, cboText.Text)
            cboText.AutoCompleteCustomSource.Insert(0, cboText.Text)
        End If

        SelectKeyword = cboText.Text
        Try
            ' Passing Me makes the host call this form's Start, Dynamics, DataPoint and Reset. A
            ' failure saves the settings and ends the program.
            MSApp.CommandState.StartPrimitive(Me, False)
        Catch ex As Exception
            SaveSetting()
            End
        End Try
    End Sub

    Public Sub Cleanup() Implements MicroStationDGN.IPrimitiveCommandEvents.Cleanup

    End Sub

    '入力データポイントのあとにくるイベント
    Public Sub DataPoint(ByRef Point As MicroStationDGN.Point3d, ByVal View As MicroStationDGN.View) Implements MicroStationDGN.IPrimitiveCommandEvents.DataPoint
        ' The element is rebuilt at the clicked point, added to the active model, and the command
        ' is restarted so further copies can be placed.
        Dynamics(Point, View, MicroStationDGN.MsdDrawingMode.msdDrawingModeTemporary)
        MSApp.ActiveModelReference.AddElement(DynaText)
        View.Redraw()
        MSApp.CommandState.StartPrimitive(Me, False)
    End Sub

    Public Sub Dynamics(ByRef Point As MicroStationDGN.Point3d, ByVal View As MicroStationDGN.View, ByVal DrawMode As MicroStationDGN.MsdDrawingMode) Implements MicroStationDGN.IPrimitiveCommandEvents.Dynamics
        Dim dblAngle As Double = 0.0
        ' The preview element is rebuilt on every cursor move. DataPoint rebuilds it at the
        ' entered point before adding it, so the placed text sits where the user clicked.
        DynaText = MSApp.CreateTextElement1(Nothing, SelectKeyword, Point, MSApp.Matrix3dIdentity)
        ' Rotation is about the insertion point's z axis only, e.g. 45 degrees becomes π/4.
        If nudAngle.Value <> 0 Then
            dblAngle = Convert.ToDouble(nudAngle.Value) / 180 * Math.PI
            DynaText.Rotate(Point, 0, 0, dblAngle)
        End If
        DynaText.Redraw(DrawMode)
    End Sub

    Public Sub Keyin(ByVal Keyin As String) Implements MicroStationDGN.IPrimitiveCommandEvents.Keyin

    End Sub

    Public Sub Reset() Implements MicroStationDGN.IPrimitiveCommandEvents.Reset
        ' A reset ends placement by returning the host to its default command.
        MSApp.CommandState.StartDefaultCommand()
    End Sub

    Public Sub Start() Implements MicroStationDGN.IPrimitiveCommandEvents.Start
        MSApp.ShowCommand("Place Text")
        MSApp.ShowPrompt("文字を置く場所をクリックしてください")
        ' Starting dynamics is what makes the host call Dynamics as the cursor moves.
        MSApp.CommandState.StartDynamics()
        MSApp.CommandState.EnableAccuSnap()
    End Sub
End Class
