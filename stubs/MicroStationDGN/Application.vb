' Stand-in for the CAD host's automation library (MicroStationDGN), which can't be had here.
' The design file named by DGN_FILE is UTF-8 text, one tab-separated entry a line:
' TextStyle<TAB>name (in order, the first is active), AngleAccuracy<TAB>n, Angle<TAB>radians,
' and Text<TAB>x<TAB>y<TAB>z<TAB>degrees<TAB>style<TAB>text for each text element placed.
' Its view is one plain window; the host quits when that window is closed.
Public Class Application
    Private ReadOnly DesignFile As String = Environment.GetEnvironmentVariable("DGN_FILE")
    Private ReadOnly ViewWindow As View
    Private ReadOnly Settings As New Settings
    Private ReadOnly Commands As New CommandState
    Private CommandText, PromptText As String
    Public ReadOnly Property ActiveDesignFile As New DesignFile
    Public ReadOnly Property ActiveModelReference As New ModelReference

    Public Sub New()
        If String.IsNullOrEmpty(DesignFile) OrElse Not IO.File.Exists(DesignFile) Then Return
        For Each line In IO.File.ReadAllLines(DesignFile)
            Dim fields = line.Split(ControlChars.Tab)
            Select Case fields(0)
                Case "TextStyle" : ActiveDesignFile.TextStyles.Styles.Add(New TextStyle With {.Name = fields(1)})
                Case "AngleAccuracy" : Settings.AngleAccuracy = Integer.Parse(fields(1))
                Case "Angle" : Settings.Angle = Double.Parse(fields(1), CultureInfo.InvariantCulture)
            End Select
        Next
        Settings.TextStyle = ActiveDesignFile.TextStyles(1)
        ViewWindow = New View(Commands)
        ActiveModelReference.DesignFile = DesignFile
        ActiveModelReference.ViewWindow = ViewWindow
        ShowCommand(String.Empty)
        ViewWindow.Show()
    End Sub

    Public ReadOnly Property Visible As Boolean
        Get
            Return ViewWindow IsNot Nothing
        End Get
    End Property

    Public Sub Quit()
        If ViewWindow IsNot Nothing Then ViewWindow.Close()
    End Sub

    ' Once the view is closed the host has quit: its settings and commands are out of reach.
    Public ReadOnly Property ActiveSettings As Settings
        Get
            If ViewWindow.IsDisposed Then Throw New COMException("The host has quit.")
            Return Settings
        End Get
    End Property

    Public ReadOnly Property CommandState As CommandState
        Get
            If ViewWindow.IsDisposed Then Throw New COMException("The host has quit.")
            Return Commands
        End Get
    End Property

    Public Sub ShowCommand(ByVal Command As String)
        CommandText = Command
        ViewWindow.Text = IO.Path.GetFileName(DesignFile) & " - " & CommandText & " > " & PromptText
    End Sub

    Public Sub ShowPrompt(ByVal Prompt As String)
        PromptText = Prompt
        ShowCommand(CommandText)
    End Sub

    Public Function Matrix3dIdentity() As Matrix3d
        Return New Matrix3d With {.XX = 1, .YY = 1, .ZZ = 1}
    End Function

    ' The new text has the active text style and angle 0; Rotate turns it.
    Public Function CreateTextElement1(ByVal Template As Element, ByVal Text As String, ByRef Origin As Point3d, ByRef Rotation As Matrix3d) As TextElement
        Return New TextElement With {.Text = Text, .Origin = Origin, .Style = Settings.TextStyle.Name, .ViewWindow = ViewWindow}
    End Function
End Class

Public Class DesignFile
    Public ReadOnly Property TextStyles As New TextStyles
End Class

Public Class TextStyles
    Friend ReadOnly Styles As New List(Of TextStyle)

    Public ReadOnly Property Count As Integer
        Get
            Return Styles.Count
        End Get
    End Property

    ' A 1-based index or a style's name.
    Default Public ReadOnly Property Item(ByVal Index As Object) As TextStyle
        Get
            If TypeOf Index Is String Then Return Styles.Find(Function(style) style.Name = CStr(Index))
            Return Styles(CInt(Index) - 1)
        End Get
    End Property
End Class

Public Class TextStyle
    Public Property Name As String
End Class

Public Class Settings
    Public Property TextStyle As TextStyle
    Public Property Angle As Double
    Public Property AngleAccuracy As Integer
End Class

Public Class CommandState
    Friend Command As IPrimitiveCommandEvents
    Friend Dynamics As Boolean

    Public Sub StartPrimitive(ByVal Primitive As IPrimitiveCommandEvents, ByVal Flag As Boolean)
        StartDefaultCommand()
        Command = Primitive
        Command.Start()
    End Sub

    Public Sub StartDynamics()
        Dynamics = True
    End Sub

    Public Sub EnableAccuSnap()
    End Sub

    ' Ends the current command; clicks in the view then do nothing.
    Public Sub StartDefaultCommand()
        If Command IsNot Nothing Then Command.Cleanup()
        Command = Nothing
        Dynamics = False
    End Sub
End Class

Public Class ModelReference
    Friend DesignFile As String
    Friend ViewWindow As View

    Public Sub AddElement(ByVal Element As Element)
        Dim text = CType(Element, TextElement)
        IO.File.AppendAllText(DesignFile, String.Join(ControlChars.Tab, "Text", text.Origin.X.ToString(CultureInfo.InvariantCulture),
            text.Origin.Y.ToString(CultureInfo.InvariantCulture), text.Origin.Z.ToString(CultureInfo.InvariantCulture),
            (text.Angle * 180 / Math.PI).ToString(CultureInfo.InvariantCulture), text.Style, text.Text) & vbLf)
        ViewWindow.Placed.Add(text)
        ViewWindow.Invalidate()
    End Sub
End Class
