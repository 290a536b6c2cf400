' Main started as the program starts it, against a design file of the test's own that the
' host's stand-in reads and writes; the host's calls into Main are made as its view makes them.
Public Class MainTests
    Implements IDisposable
    Private ReadOnly DesignFile As String = IO.Path.GetTempFileName()
    Private Form As Main

    Private Sub Start(ParamArray lines As String())
        IO.File.WriteAllLines(DesignFile, {"TextStyle" & vbTab & "Standard", "TextStyle" & vbTab & "Title"}.Concat(lines))
        Environment.SetEnvironmentVariable("DGN_FILE", DesignFile)
        Form = New Main
        Form.Show()
    End Sub

    Private Function Find(Of T)(name As String) As T
        Return CType(CObj(Form.Controls(name)), T)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each open In Application.OpenForms.Cast(Of Form).ToArray()
            open.Close()
        Next
        IO.File.Delete(DesignFile)
    End Sub

    <Fact>
    Public Sub StartListsTheHostsStylesAndAngleAccuracy()
        Start("AngleAccuracy" & vbTab & "3")
        Dim styles = Find(Of ComboBox)("cboTextStyle")
        Assert.Equal({"Standard", "Title"}, styles.Items.Cast(Of String)())
        Assert.Equal("Standard", styles.Text)
        Assert.Equal(3, Find(Of NumericUpDown)("nudAngle").DecimalPlaces)
    End Sub

    <Fact>
    Public Sub HistorySizeAndPlaceComeBackOnTheNextStart()
        Dim text = "J12 " & Guid.NewGuid().ToString()
        Start()
        Find(Of ComboBox)("cboText").Text = text
        Find(Of Button)("btnExecute").PerformClick()
        Form.Size = New Drawing.Size(420, 100)
        Form.Location = New Drawing.Point(30, 40)
        Form.Close()
        Start()
        Assert.Equal(text, Find(Of ComboBox)("cboText").Items(0))
        Assert.Equal(New Drawing.Size(420, 100), Form.Size)
        Assert.Equal(New Drawing.Point(30, 40), Form.Location)
    End Sub
End Class
