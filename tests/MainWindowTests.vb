Imports System.Threading

''' <summary>
''' Startup through the application framework, layout on resize, and the pixels the wave view draws,
''' each test run on its own UI thread through OnUiThread.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub StartOpensMainWindowAndStartTimerRedrawsBothPanes()
        ' Creates the program's own MyApplication and runs it, so MainWindow opens the way the
        ' program itself starts it.
        OnUiThread(Sub()
                       Dim app As New xlogic_a.My.MyApplication()
                       Dim texts As String = "", markers As String = "", names As String = ""
                       Dim firstW As Object = Nothing, firstC As Object = Nothing, laterW As Object = Nothing, laterC As Object = Nothing
                       Dim ticks As Integer
                       ' The probe timer is created in Startup so that app.Run's message loop
                       ' pumps it. Its first tick, after 700 ms, keeps both screen buffers. Its
                       ' second tick, 700 ms later, reads the window's state and closes it so that
                       ' app.Run can return.
                       AddHandler app.Startup, Sub()
                                                   Dim probe As New System.Windows.Forms.Timer With {.Interval = 700, .Enabled = True}
                                                   AddHandler probe.Tick, Sub()
                                                                              ticks += 1
                                                                              Dim w As MainWindow = Win()
                                                                              ' The first tick only stores the buffers and leaves
                                                                              ' the probe running for a second tick.
                                                                              If ticks = 1 Then
                                                                                  firstW = GetField(w, "ScrnBuffW")
                                                                                  firstC = GetField(w, "ScrnBuffC")
                                                                                  Exit Sub
                                                                              End If
                                                                              probe.Stop()
                                                                              laterW = GetField(w, "ScrnBuffW")
                                                                              laterC = GetField(w, "ScrnBuffC")
                                                                              ' Visible is read before Close, so "True" in the
                                                                              ' expected string means the window was showing
                                                                              ' during the run.
                                                                              texts = String.Join("|", w.Text, w.Button1.Text, w.Button2.Text, w.Button3.Text, w.Label1.Text, w.Visible)
                                                                              ' Marker and Chan come back from GetField as Object,
                                                                              ' so Position and Name are resolved late bound.
                                                                              markers = GetField(w, "Marker")(0).Position & "," & GetField(w, "Marker")(1).Position
                                                                              names = GetField(w, "Chan")(0).Name & "," & GetField(w, "Chan")(7).Name
                                                                              w.Close()
                                                                          End Sub
                                               End Sub
                       ' app.Run blocks this thread while pumping messages. The captured strings
                       ' and buffers are checked only after it returns.
                       app.Run(New String() {})

                       ' The expected string is the title, the three button captions, the label
                       ' text and the visibility, joined by "|".
                       Assert.Equal("XLogic|Reconnect|Capture|Options|Not connected|True", texts)
                       Assert.Equal("1000,900", markers)
                       Assert.Equal("Chan1,Chan8", names)
                       Assert.NotNull(firstW)
                       ' A different bitmap object at the second tick than at the first is taken
                       ' as the sign that both panes were redrawn in between.
                       Assert.NotSame(firstW, laterW)
                       Assert.NotSame(firstC, laterC)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ResizeKeepsMinimumAndFollowsWidth()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       ' 500 by 300 is below the window's minimum size, so after the resize
                       ' messages are pumped the size is expected to be 800 by 450.
                       w.Size = New Size(500, 300)
                       Pump(50)
                       Assert.Equal(New Size(800, 450), w.Size)
                       w.Width = 1100
                       Pump(50)
                       ' At a width of 1100, PbWave is expected to be 930 wide and the logo to sit
                       ' 15 pixels from the right edge. The screen buffer and the overview bitmap
                       ' are expected to follow PbWave's new width.
                       Assert.Equal(930, w.PbWave.Width)
                       Assert.Equal(1100 - w.PbLogo.Width - 15, w.PbLogo.Left)
                       Assert.Equal(930, CType(GetField(w, "ScrnBuffW"), Bitmap).Width)
                       Assert.Equal(930, CType(GetField(w, "Minimap"), Bitmap).Width)
                   End Sub)
    End Sub

    <Fact>
    Public Sub WaveViewDrawsLevelsEdgesAndMarkerLine()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       ' TmpDat is changed in place through the array reference GetField returns,
                       ' so MainWindow draws this data without any capture.
                       Dim dat As Byte() = GetField(w, "TmpDat")
                       Array.Clear(dat, 0, dat.Length)
                       ' Samples 0 to 9 set bit 0 (channel 0 high) and samples 50 to 59 set bit 1
                       ' (channel 1 high). All other samples stay 0.
                       For i As Integer = 0 To 9
                           dat(i) = 1
                           dat(50 + i) = 2
                       Next
                       ' With DispEnd at 100, marker 0 at sample 30 lies at x = 30 * 5 = 150.
                       SetField(w, "DispEnd", 100)
                       SetMarker(w, 0, 30)
                       w.ColorTraces = False
                       w.TraceColor = Color.Lime
                       ' Both redraws are called directly, so the buffer holds this data before
                       ' any pixel is read.
                       w.RedrawMinimap()
                       w.RedrawTraces()

                       Dim lime As Integer = Color.Lime.ToArgb(), black As Integer = Color.Black.ToArgb()
                       ' Channel 0's row starts at 50: high is drawn at 55, low at 75, sample n at 5n.
                       Assert.Equal({lime, black}, {Pixel(w, 25, 55), Pixel(w, 25, 75)})
                       ' x = 75 is sample 15, where channel 0 is low again. At x = 50, the edge
                       ' between samples 9 and 10, a vertical line through y = 65 is expected.
                       Assert.Equal({black, lime}, {Pixel(w, 75, 55), Pixel(w, 75, 75)})
                       Assert.Equal(lime, Pixel(w, 50, 65))
                       ' Channel 1's row is 30 pixels below channel 0's. At x = 275 (sample 55),
                       ' its high level at y = 85 is lime and its low level at 105 is black.
                       Assert.Equal({lime, black}, {Pixel(w, 275, 85), Pixel(w, 275, 105)})
                       ' The marker line at x = 150 is expected in Aqua both above the traces at y
                       ' = 20 and inside channel 0's row at y = 65.
                       Assert.Equal({Color.Aqua.ToArgb(), Color.Aqua.ToArgb()}, {Pixel(w, 150, 20), Pixel(w, 150, 65)})

                       w.ColorTraces = True
                       w.RedrawTraces()
                       ' With ColorTraces on, the same high pixel takes channel 0's colour instead
                       ' of TraceColor.
                       Assert.Equal(Color.FromArgb(255, 190, 0).ToArgb(), Pixel(w, 25, 55))
                   End Sub)
    End Sub
End Class
