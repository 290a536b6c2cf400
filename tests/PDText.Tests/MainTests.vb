' Main started as the program starts it, against a design file of the test's own that the
' host's stand-in reads and writes; the host's calls into Main are made as its view makes them.
Public Class MainTests
    Implements IDisposable
    ''' <summary>
    ''' Each test gets its own temporary design file, which Dispose deletes; GetTempFileName creates
    ''' it empty, and Start overwrites it.
    ''' </summary>
    Private ReadOnly DesignFile As String = IO.Path.GetTempFileName()
    Private Form As Main

    Private Sub Start(ParamArray lines As String())
        ' Every design file starts with the styles Standard and Title, in that order. The host
        ' makes its first style active, so Standard is the starting style. A test's own lines,
        ' such as AngleAccuracy or Angle, come after the two styles.
        IO.File.WriteAllLines(DesignFile, {"TextStyle" & vbTab & "Standard", "TextStyle" & vbTab & "Title"}.Concat(lines))
        ' The host reads DGN_FILE only once, when it is constructed. The variable must be set
        ' before New Main so that any host built during startup opens this test's file.
        Environment.SetEnvironmentVariable("DGN_FILE", DesignFile)
        Form = New Main
        Form.Show()
    End Sub

    Private Function Find(Of T)(name As String) As T
        ' Controls(name) searches only the form's direct children by Name. T has no constraint, so
        ' the control is cast through Object.
        Return CType(CObj(Form.Controls(name)), T)
    End Function

    ' A menu entry, by the names of the entries leading to it.
    Private Sub ClickMenu(ParamArray path As String())
        ' The first name picks an entry of the form's context menu, and each later name is looked
        ' up in the previous entry's DropDownItems. For example, ("cmiEditHistory",
        ' "cmiDeleteHistory") reaches a submenu entry.
        Dim item = Form.ContextMenuStrip.Items(path(0))
        For Each name In path.Skip(1)
            item = CType(item, ToolStripMenuItem).DropDownItems(name)
        Next
        item.PerformClick()
    End Sub

    Private Shared Sub Raise(target As Object, method As String, e As EventArgs)
        ' Uses reflection to call protected handlers such as OnMouseDown, the way the window
        ' itself would call them.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Private ReadOnly Property View As MicroStationDGN.View
        Get
            ' OpenForms lists forms in the order they opened, so Last gives the newest view, the
            ' one made by the latest Start.
            Return Application.OpenForms.OfType(Of MicroStationDGN.View).Last()
        End Get
    End Property

    Private ReadOnly Property Host As MicroStationDGN.Application
        Get
            ' Reads Main's private MSApp field, so the test sees the same host object that Main
            ' talks to.
            Return CType(GetType(Main).GetField("MSApp", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form), MicroStationDGN.Application)
        End Get
    End Property

    Private Function PlacedTexts() As String()
        ' Only lines that AddElement appends start with "Text" and a tab. "TextStyle" lines have
        ' an S after "Text", so they are excluded.
        Return IO.File.ReadAllLines(DesignFile).Where(Function(line) line.StartsWith("Text" & vbTab)).ToArray()
    End Function

    ' The history as Main_Load fills it from the settings.
    Private Function FillHistory(ParamArray entries As String()) As ComboBox
        Dim history = Find(Of ComboBox)("cboText")
        ' The combo's Items and its AutoCompleteCustomSource are separate lists, so both are
        ' filled with the same entries.
        history.Items.Clear()
        history.Items.AddRange(entries)
        history.AutoCompleteCustomSource.Clear()
        history.AutoCompleteCustomSource.AddRange(entries)
        Return history
    End Function

    ' The user's OK, then the host's cursor move and click at (x, y).
    Private Sub Place(text As String, x As Double, y As Double)
        Find(Of ComboBox)("cboText").Text = text
        Find(Of Button)("btnExecute").PerformClick()
        Dim point As New MicroStationDGN.Point3d With {.X = x, .Y = y}
        ' Feeds a cursor move and then a click, in that order, both at the same point.
        Form.Dynamics(point, View, MicroStationDGN.MsdDrawingMode.msdDrawingModeTemporary)
        Form.DataPoint(point, View)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The open forms are copied first, because closing a form removes it from OpenForms during
        ' the loop.
        For Each open In Application.OpenForms.Cast(Of Form).ToArray()
            open.Close()
        Next
        IO.File.Delete(DesignFile)
    End Sub

    <Fact>
    Public Sub StartListsTheHostsStylesAndAngleAccuracy()
        ' AngleAccuracy 3 is expected to become the angle control's DecimalPlaces.
        Start("AngleAccuracy" & vbTab & "3")
        Dim styles = Find(Of ComboBox)("cboTextStyle")
        Assert.Equal({"Standard", "Title"}, styles.Items.Cast(Of String)())
        Assert.Equal("Standard", styles.Text)
        Assert.Equal(3, Find(Of NumericUpDown)("nudAngle").DecimalPlaces)
    End Sub

    <Fact>
    Public Sub PlaceTextAtEachClickTurnedByTheAngle()
        Start()
        Find(Of Button)("btnExecute").PerformClick()
        ' OK was pressed with empty text, so this click in the view must place nothing.
        Raise(View, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Assert.Empty(PlacedTexts())

        Dim text = "Placed " & Guid.NewGuid().ToString()
        Find(Of NumericUpDown)("nudAngle").Value = 30
        ' A point entered before any cursor move, and one entered away from the last preview.
        Dim entered As New MicroStationDGN.Point3d With {.X = 70, .Y = 80}
        Find(Of ComboBox)("cboText").Text = text
        Find(Of Button)("btnExecute").PerformClick()
        ' The first point arrives with no cursor move before it. The second one, at 357, lands
        ' away from the last preview at (10, 20). All four points are written in the order they
        ' were clicked.
        Form.DataPoint(entered, View)
        Place(text, 10, 20)
        Form.DataPoint(entered, View)
        Place(text, 40, 50)
        Form.Reset()
        ' After Reset, a further click places nothing, so only four lines are expected.
        Raise(View, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))

        ' Z is written as 0 because Point3d.Z is never set. The angle is written in degrees:
        ' AddElement converts it from radians.
        Assert.Equal({String.Join(vbTab, "Text", 70, 80, 0, 30, "Standard", text),
                      String.Join(vbTab, "Text", 10, 20, 0, 30, "Standard", text),
                      String.Join(vbTab, "Text", 70, 80, 0, 30, "Standard", text),
                      String.Join(vbTab, "Text", 40, 50, 0, 30, "Standard", text)}, PlacedTexts())
        Dim history = Find(Of ComboBox)("cboText").Items.Cast(Of String)()
        Assert.Equal(text, history.First())
        ' The same text placed four times appears only once, at the top of the history.
        Assert.Equal(1, history.Count(Function(entry) entry = text))
        Assert.Contains("Place Text", View.Text)
    End Sub

    <Fact>
    Public Sub AtTheCapANewTextRemovesTheLastEntry()
        Start()
        ' 5000 entries, T0 to T4999. After "New" is placed, the count stays at 5000 with "New"
        ' first and T4999 gone.
        Dim history = FillHistory(Enumerable.Range(0, 5000).Select(Function(i) "T" & i).ToArray())
        Place("New", 0, 0)
        Assert.Equal(5000, history.Items.Count)
        Assert.Equal("New", history.Items(0))
        Assert.DoesNotContain("T4999", history.Items.Cast(Of String)())
        Assert.Equal(history.Items.Cast(Of String)(), history.AutoCompleteCustomSource.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ChosenStyleIsUsedForTheNextText()
        Start()
        Find(Of ComboBox)("cboTextStyle").Text = "Title"
        Place("Titled", 0, 0)
        ' AddElement writes the style and then the text as the last two tab fields.
        Assert.EndsWith(vbTab & "Title" & vbTab & "Titled", PlacedTexts().Single())
    End Sub

    <Fact>
    Public Sub AngleGoesToTheHostInRadiansAnd360WrapsToZero()
        Start()
        Dim angle = Find(Of NumericUpDown)("nudAngle")
        angle.Value = 90
        ' 90 degrees reaches the host as π/2 radians, compared to 12 decimal places.
        Assert.Equal(Math.PI / 2, Host.ActiveSettings.Angle, 12)
        angle.Value = 360
        Assert.Equal(0D, angle.Value)
        Assert.Equal(0.0, Host.ActiveSettings.Angle)
    End Sub

    <Fact>
    Public Sub PointerEnteringRereadsStyleAndAngleFromTheHost()
        ' The host starts at -π/2 radians. -90 degrees wraps to -90 + 360 = 270 in the control.
        Start("Angle" & vbTab & "-1.5707963267948966")
        Host.ActiveSettings.TextStyle = Host.ActiveDesignFile.TextStyles("Title")
        ' The pointer entering Main's form is what rereads the host's style and angle.
        Raise(Form, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal("Title", Find(Of ComboBox)("cboTextStyle").Text)
        Assert.Equal(270D, Find(Of NumericUpDown)("nudAngle").Value)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheDisplayedTextOnly()
        Start()
        Dim history = FillHistory("a", "b")
        ' "c" is not in the history, so deleting it removes nothing and the count stays at 2.
        history.Text = "c"
        ClickMenu("cmiDeleteText")
        Assert.Equal(2, history.AutoCompleteCustomSource.Count)
        history.Text = "b"
        ClickMenu("cmiDeleteText")
        Assert.Equal({"a"}, history.Items.Cast(Of String)())
        Assert.Equal({"a"}, history.AutoCompleteCustomSource.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub SortKeepsTheHistorySorted()
        Start()
        Dim history = FillHistory("b", "c", "a")
        ClickMenu("cmiSortText")
        ' Once sorting is chosen, a new entry goes to its sorted place: "ab" between "a" and "b".
        Place("ab", 0, 0)
        Assert.Equal({"a", "ab", "b", "c"}, history.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheHistory()
        Start()
        Dim history = FillHistory("a", "b")
        ClickMenu("cmiEditHistory", "cmiDeleteHistory")
        Assert.Equal(0, history.Items.Count + history.AutoCompleteCustomSource.Count)
    End Sub

    <Fact>
    Public Sub RefreshPutsTheFocusBackInTheTextBox()
        Start()
        ' The form must be active for Focus and ActiveControl to take effect.
        Form.Activate()
        Find(Of NumericUpDown)("nudAngle").Focus()
        ClickMenu("cmiRefresh")
        Assert.Same(Find(Of ComboBox)("cboText"), Form.ActiveControl)
    End Sub

    <Fact>
    Public Sub HistorySizeAndPlaceComeBackOnTheNextStart()
        Dim text = "Kept " & Guid.NewGuid().ToString()
        Start()
        Find(Of ComboBox)("cboText").Text = text
        ' Only OK is pressed, with no click in the view, yet the text is expected in the history
        ' after restart.
        Find(Of Button)("btnExecute").PerformClick()
        Form.Size = New Drawing.Size(420, 100)
        Form.Location = New Drawing.Point(30, 40)
        ' Closing the form saves the history, size and location, and the second Start must restore
        ' them.
        Form.Close()
        Start()
        Assert.Equal(text, Find(Of ComboBox)("cboText").Items(0))
        Assert.Equal(New Drawing.Size(420, 100), Form.Size)
        Assert.Equal(New Drawing.Point(30, 40), Form.Location)
    End Sub

    <Fact>
    Public Sub HelpOpensTheManualBesideTheProgram()
        ' The system's viewer, as xdg-open, notes the file it is handed.
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Dim opened = IO.Path.Combine(folder, "opened")
        ' The script writes its first argument to the file "opened".
        IO.File.WriteAllText(IO.Path.Combine(folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & opened & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & IO.Path.Combine(folder, "xdg-open")).WaitForExit()
        ' The folder is put first on PATH, so this script is found before any system xdg-open.
        Environment.SetEnvironmentVariable("PATH", folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        Start()
        Raise(Form, "OnHelpButtonClicked", New ComponentModel.CancelEventArgs())
        ' The viewer runs as a separate process, so the test waits up to 5000 ms for it to write
        ' the path.
        Threading.SpinWait.SpinUntil(Function() IO.File.Exists(opened) AndAlso IO.File.ReadAllText(opened).Length > 0, 5000)
        Dim manual = IO.File.ReadAllText(opened).Trim()
        ' The manual is expected in the same folder as Main's assembly.
        Assert.Equal(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Main).Assembly.Location), "Torisetsu.pdf"), manual)
        Assert.True(IO.File.Exists(manual))
    End Sub
End Class
