''' <summary>
''' Viewing and editing through MainWindow's own event handlers: the wheel on the form, mouse
''' events on PbWave and PbChan, the channel panel, and the Options dialog as MainWindow opens it.
''' </summary>
Public Class ViewTests

    ''' <summary>Shows MainWindow with the mouse over the wave view at x = 300.</summary>
    Private Shared Function ShowWithCursorOnWave() As MainWindow
        ' Entering and moving over PbWave goes through MainWindow's own handlers, which give the
        ' wheel zoom a cursor position to keep fixed.
        Dim w As MainWindow = ShowMain()
        Raise(w.PbWave, "OnMouseEnter", EventArgs.Empty)
        Mouse(w.PbWave, "Move", 300, 100)
        Return w
    End Function

    ''' <summary>
    ''' The wheel event is raised on the form, not on PbWave, at (300, 100). Zoom returns DispZoom
    ''' as it stands after the handler has run.
    ''' </summary>
    Private Shared Function Zoom(ByVal w As MainWindow, ByVal delta As Integer) As Single
        Mouse(w, "Wheel", 300, 100, delta)
        Return GetField(w, "DispZoom")
    End Function

    ''' <summary>
    ''' A left-button press, a single move and a release, so handlers see only the start point and
    ''' the end point.
    ''' </summary>
    Private Shared Sub Drag(ByVal c As Control, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Mouse(c, "Down", x1, y1)
        Mouse(c, "Move", x2, y2)
        Mouse(c, "Up", x2, y2)
    End Sub

    <Fact>
    Public Sub WheelZoomsKeepingTheSampleUnderTheCursor()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowWithCursorOnWave()
                       ' At the default 5 pixels a sample, DispPos 100 puts sample 160 under x =
                       ' 300.
                       SetField(w, "DispPos", 100)
                       ' Sample 100 + 300/5 = 160 stays under x = 300: 110 + 300/6 = 160.
                       Assert.Equal(6.0F, Zoom(w, 120))
                       Assert.Equal(110, GetField(w, "DispPos"))
                       ' One step back out is expected to restore both the zoom and the position
                       ' exactly.
                       Assert.Equal(5.0F, Zoom(w, -120))
                       Assert.Equal(100, GetField(w, "DispPos"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ZoomStepsAndLimits()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowWithCursorOnWave()
                       SetField(w, "DispZoom", 9.0F)
                       ' From 9 one step in reaches 10, and the next step reaches 15, so steps
                       ' above 10 are larger than steps below it.
                       Assert.Equal({10.0F, 15.0F}, {Zoom(w, 120), Zoom(w, 120)})
                       SetField(w, "DispZoom", 95.0F)
                       ' From 95 the zoom reaches 100 and then stays there, so 100 is the top.
                       Assert.Equal({100.0F, 100.0F}, {Zoom(w, 120), Zoom(w, 120)})
                       SetField(w, "DispZoom", 10.0F)
                       ' From 10 one step out drops straight to 5.
                       Assert.Equal(5.0F, Zoom(w, -120))
                       SetField(w, "DispZoom", 2.0F)
                       ' From 2 the zoom goes to 1 and then to 0.9, so steps below 1 are smaller
                       ' again.
                       Assert.Equal({1.0F, 0.9F}, {Zoom(w, -120), Zoom(w, -120)})
                       ' Ten more steps out must reach the lowest zoom. The test takes whatever
                       ' value it settles on between 0.09 and 0.1 and expects one further step to
                       ' leave it unchanged.
                       For i As Integer = 1 To 10
                           Zoom(w, -120)
                       Next
                       Dim floor As Single = GetField(w, "DispZoom")
                       Assert.InRange(floor, 0.09F, 0.1F)
                       Assert.Equal(floor, Zoom(w, -120))
                       ' Zooming out at the start of the capture holds the view at sample 0.
                       SetField(w, "DispZoom", 5.0F)
                       SetField(w, "DispPos", 0)
                       ' Zooming out around x = 300 would move the left edge before sample 0, so
                       ' the position is expected to be clamped to 0.
                       Zoom(w, -120)
                       Assert.Equal(0, GetField(w, "DispPos"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub DragInTheTraceRowsPans()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       SetField(w, "DispPos", 1000)
                       ' y = 100 lies in the trace rows. A drag of 100 pixels to the left at 5
                       ' pixels a sample moves the view 20 samples later: 1000 + 100 / 5 = 1020.
                       Drag(w.PbWave, 400, 100, 300, 100)
                       Assert.Equal(1020, GetField(w, "DispPos"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub PanIsHeldWithinTheCapture()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       ' Dragging right from sample 0 would give a negative position, which is
                       ' held at 0.
                       Drag(w.PbWave, 100, 100, 400, 100)
                       Assert.Equal(0, GetField(w, "DispPos"))
                       SetField(w, "DispPos", 9900)
                       ' A 400-pixel drag to the left from 9900 would pass the end of the 10000
                       ' samples. The view is expected to stop where its right edge meets the end,
                       ' at 10000 minus Width / 5 visible samples.
                       Drag(w.PbWave, 400, 100, 0, 100)
                       Assert.Equal(CInt(10000 - w.PbWave.Width / 5.0F), GetField(w, "DispPos"))
                       ' A capture shorter than the view is shown from its first sample.
                       SetField(w, "DispEnd", 100)
                       Drag(w.PbWave, 400, 100, 300, 100)
                       Assert.Equal(0, GetField(w, "DispPos"))
                       Drag(w.PbWave, 50, 310, 60, 310)
                       Assert.Equal(0, GetField(w, "DispPos"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub OverviewDragCentresTheView()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       Dim width As Integer = w.PbWave.Width
                       ' perPixel is the number of samples each overview pixel covers across 10000
                       ' samples. visible is the number of samples the trace view shows at 5
                       ' pixels a sample.
                       Dim perPixel As Single = 10000 / width, visible As Single = width / 5.0F
                       ' A press and release on the same point of the overview at y = 310. The
                       ' view's centre, pos + visible / 2, should fall within one overview pixel
                       ' of the sample under the cursor.
                       Drag(w.PbWave, width \ 2, 310, width \ 2, 310)
                       Dim pos As Integer = GetField(w, "DispPos")
                       Assert.InRange(pos + visible / 2, (width \ 2 - 1) * perPixel, (width \ 2 + 1) * perPixel)
                       ' Centring on the last overview pixel would put the view past the end, so
                       ' the position is expected to be clamped to 10000 - visible.
                       Drag(w.PbWave, width - 1, 310, width - 1, 310)
                       Assert.Equal(CInt(10000 - visible), GetField(w, "DispPos"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub MarkerDragMovesItAndTheOverviewShowsItOnRelease()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       SetField(w, "DispPos", 950)
                       ' The overview bitmap is kept before the drag so the test can tell that a
                       ' new one is made on release.
                       Dim map As Object = GetField(w, "Minimap")
                       ' Marker 0 at sample 1000 is at x = (1000 - 950) * 5 = 250.
                       Drag(w.PbWave, 251, 20, 300, 20)
                       Assert.Equal(1010, GetField(w, "Marker")(0).Position)
                       Assert.NotSame(map, GetField(w, "Minimap"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub MarkerBandGrabsTheHighestIndexWithinTenPixels()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       SetField(w, "DispPos", 950)
                       ' Marker 1 at 1001 sits at x = 255 and marker 0 at x = 250. A press at 252
                       ' is within 10 pixels of both, and only marker 1, the higher index, is
                       ' expected to move.
                       SetMarker(w, 1, 1001)
                       Drag(w.PbWave, 252, 20, 300, 20)
                       Assert.Equal({1000, 1010}, {GetField(w, "Marker")(0).Position, GetField(w, "Marker")(1).Position})
                       ' 15 pixels (3 samples) from marker 0 and 35 from marker 1: nothing is grabbed.
                       Drag(w.PbWave, 265, 20, 400, 20)
                       ' Both positions unchanged shows that a press outside the band moves no
                       ' marker, however far the mouse is dragged.
                       Assert.Equal({1000, 1010}, {GetField(w, "Marker")(0).Position, GetField(w, "Marker")(1).Position})
                   End Sub)
    End Sub

    <Fact>
    Public Sub ChannelPanelStoresNameAndColour()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       ' PbChan's rows start at y = 50 and are 30 pixels high, so this release
                       ' lands in the third row, index 2, whose default name is "Chan3".
                       Mouse(w.PbChan, "Up", 10, 50 + 2 * 30 + 5)
                       Assert.True(w.Panel1.Visible)
                       Assert.Equal("Chan3", w.TextBox1.Text)
                       w.TextBox1.Text = "CLK"
                       ' Enter in TextBox1 is expected to store the name in Chan(2) and hide the
                       ' panel.
                       Raise(w.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                       Assert.Equal("CLK", GetField(w, "Chan")(2).Name)
                       Assert.False(w.Panel1.Visible)

                       Mouse(w.PbChan, "Up", 10, 50 + 3 * 30 + 5)
                       w.Label2.BackColor = Color.Blue
                       ' Button4 is expected to store Label2's BackColor as row 3's colour.
                       w.Button4.PerformClick()
                       Assert.Equal(Color.Blue, GetField(w, "Chan")(3).Color)

                       Mouse(w.PbChan, "Up", 10, 50 + 4 * 30 + 5)
                       w.TextBox1.Text = "SDA"
                       ' The answer is armed before the click, because Label2's click opens a
                       ' modal dialog that blocks until the timer presses OK. The name typed
                       ' beforehand is expected to be stored, and the panel to close.
                       AnswerDialog("OK")
                       Raise(w.Label2, "OnClick", EventArgs.Empty)
                       Assert.Equal("SDA", GetField(w, "Chan")(4).Name)
                       Assert.False(w.Panel1.Visible)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ClickingAnotherRowStoresTheOpenOneFirst()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       ' Row 0 is opened and edited but never confirmed with Enter or Button4.
                       Mouse(w.PbChan, "Up", 10, 50 + 5)
                       w.TextBox1.Text = "A"
                       w.Label2.BackColor = Color.Red
                       ' Opening row 1 is expected to store row 0's pending name and colour first,
                       ' then load the panel with row 1.
                       Mouse(w.PbChan, "Up", 10, 50 + 30 + 5)
                       Assert.Equal("A", GetField(w, "Chan")(0).Name)
                       Assert.Equal(Color.Red, GetField(w, "Chan")(0).Color)
                       Assert.Equal("Chan2", w.TextBox1.Text)
                       Assert.True(w.Panel1.Visible)
                   End Sub)
    End Sub

    <Fact>
    Public Sub OptionsApplyHandsTheColoursToMainWindowAndRedraws()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       ' Button3 is expected to show Options and disable MainWindow while the
                       ' dialog is open. The dialog is read from My.Forms, which holds one Options
                       ' per thread.
                       w.Button3.PerformClick()
                       Dim o As Options = xlogic_a.My.MyProject.Forms.Options
                       Assert.True(o.Visible)
                       Assert.False(w.Enabled)
                       Assert.Equal({w.GridColor.ToArgb(), Color.Black.ToArgb()}, {o.ColGrid.BackColor.ToArgb(), o.ColTrace.BackColor.ToArgb()})
                       ' With the default settings, the trace label opens as "Use channel" on
                       ' black.
                       Assert.Equal("Use channel", o.ColTrace.Text)

                       ' Emptying ColTrace's text marks a picked colour, so Apply (Button2) is
                       ' expected to turn ColorTraces off and pass Red and Blue on to MainWindow.
                       o.ColTrace.Text = ""
                       o.ColTrace.BackColor = Color.Red
                       o.ColGrid.BackColor = Color.Blue
                       o.Button2.PerformClick()
                       Assert.Equal({Color.Red, Color.Blue}, {w.TraceColor, w.GridColor})
                       Assert.False(w.ColorTraces)
                       Assert.True(w.Enabled)
                       Assert.False(o.Visible)
                       ' Channel 0's low level (row from 50, low at 75) is drawn in the new colour.
                       Assert.Equal(Color.Red.ToArgb(), Pixel(w, 10, 75))
                   End Sub)
    End Sub

    <Fact>
    Public Sub OptionsLabelsModesAndCancel()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       w.Button3.PerformClick()
                       Dim o As Options = xlogic_a.My.MyProject.Forms.Options
                       ' A picked colour clears the label's text; a cancelled pick means "Use channel".
                       o.ColTrace.BackColor = Color.Lime
                       ' OK is pressed without choosing another colour, and Lime, the label's
                       ' colour before the click, is expected to remain.
                       AnswerDialog("OK")
                       Raise(o.ColTrace, "OnClick", EventArgs.Empty)
                       Assert.Equal({"", Color.Lime.ToArgb().ToString()}, {o.ColTrace.Text, o.ColTrace.BackColor.ToArgb().ToString()})
                       ' A cancelled trace pick is expected to reset the label to black as well as
                       ' restore its text.
                       AnswerDialog("Cancel")
                       Raise(o.ColTrace, "OnClick", EventArgs.Empty)
                       Assert.Equal({"Use channel", Color.Black.ToArgb().ToString()}, {o.ColTrace.Text, o.ColTrace.BackColor.ToArgb().ToString()})
                       ' The grid has no channel mode: a cancelled pick keeps its colour.
                       o.ColGrid.BackColor = Color.Blue
                       AnswerDialog("Cancel")
                       Raise(o.ColGrid, "OnClick", EventArgs.Empty)
                       Assert.Equal(Color.Blue, o.ColGrid.BackColor)

                       ' Cancel leaves MainWindow's colours as they were.
                       Dim before() As Color = {w.TraceColor, w.GridColor, w.ChanColor}
                       ' Button1 is the dialog's cancel. The three colours are compared before and
                       ' after it is pressed.
                       o.Button1.PerformClick()
                       Assert.Equal(before, {w.TraceColor, w.GridColor, w.ChanColor})
                       Assert.True(w.Enabled)

                       ' "Use channel" on Apply turns the channel's own colour on and keeps ChanColor.
                       w.Button3.PerformClick()
                       ' The label text is set directly here rather than through the colour
                       ' dialog.
                       o.ColChan.Text = "Use channel"
                       o.Button2.PerformClick()
                       Assert.True(w.ColorChann)
                       Assert.Equal(before(2), w.ChanColor)

                       ' Closing the dialog re-enables the main window too.
                       w.Button3.PerformClick()
                       ' Closing Options without pressing either button is expected to leave
                       ' MainWindow enabled.
                       o.Close()
                       Assert.True(w.Enabled)
                   End Sub)
    End Sub
End Class
