' Shows eight one-bit channels of a byte capture as waveforms, with bit n of each byte in TmpDat
' being channel n, and fetches that capture from a device over a serial port. The redraw methods
' paint into off-screen bitmaps and copy them to PbWave and PbChan, whose Paint handlers repaint
' from those bitmaps; RedrawMinimap must run before RedrawTraces, because RedrawTraces copies the
' Minimap bitmap into the overview strip. Mouse handlers on PbWave share DispPos, DispZoom and the
' drag flags to pan, jump via the overview, move markers and zoom around the cursor. Button1
' starts Timer1, which probes COM ports one per tick. Button2 then requests a capture, stores it
' in TmpDat, sets DispEnd and redraws.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Threading

Public Class MainWindow
    ''' <summary>
    ''' Per-channel display settings: Name and Color appear in the channel column, Color also colors
    ''' the trace when ColorTraces is set, and Triger is used as an index into ImgTrig.
    ''' </summary>
    Private Structure StrucChannel
        Dim Data() As Boolean
        Dim Color As Color
        Dim Name As String
        Dim Triger As Integer
    End Structure

    ''' <summary>
    ''' Position is a sample index; RedrawMinimap and RedrawTraces draw a marker only while 0 &lt;
    ''' Position &lt; DispEnd.
    ''' </summary>
    Private Structure StrucMarker
        Dim Position As Integer
        Dim Color As Color
        Dim Name As String
    End Structure

    ''' <summary>
    ''' Channel rows are ChGridSize pixels high and start DispOfset below the top of both picture
    ''' boxes, so channel 3's row begins at 3*30+50 = 140. DispEnd is the number of samples shown
    ''' and is replaced by the capture length.
    ''' </summary>
    Dim ChGridSize As Integer = 30
    Dim DispOfset As Integer = 50
    Dim DispEnd As Integer = 10000
    ''' <summary>
    ''' DispPos is the first visible sample and DispZoom the pixels per sample; at zoom 5 a
    ''' 630-pixel view shows 126 samples.
    ''' </summary>
    Dim DispPos As Integer
    Dim DispZoom As Single

    ''' <summary>
    ''' The overview strip occupies y 300 to 330 of PbWave; RedrawMinimap gives each channel 3
    ''' pixels of it, so the eight channels use 24 rows.
    ''' </summary>
    Dim DispMinimapPos As Integer = 300
    Dim DispMinimapSize As Integer = 30

    ''' <summary>
    ''' Capture buffer of 65537 bytes, one per sample, large enough for the 16-bit length that
    ''' Button2_Click reads.
    ''' </summary>
    Dim TmpDat(65536) As Byte
    ''' <summary>
    ''' 101 marker slots; slots left at Position 0 are not drawn.
    ''' </summary>
    Dim Marker(100) As StrucMarker
    ''' <summary>
    ''' Nine elements, of which the loops use indexes 0 to 7.
    ''' </summary>
    Dim Chan(8) As StrucChannel

    ''' <summary>
    ''' Pointer state shared by the PbWave handlers: MouseXWave is the last pointer x, used by the
    ''' zoom methods, ClickX and ClickY come from MouseDown, and PbWave_MouseUp clears the three
    ''' drag flags.
    ''' </summary>
    Dim MouseInPbWave As Boolean
    Dim MouseXWave As Integer
    Dim MouseYWave As Integer
    Dim ClickX As Integer
    Dim ClickY As Integer
    Dim MouseDownWave As Boolean
    Dim MouseDownMap As Boolean

    Dim MouseDownMark As Boolean
    Dim MouseDownMarkIndex As Integer

    ''' <summary>
    ''' DispPos at the start of a pan drag; the pan offset is measured from it.
    ''' </summary>
    Dim DispPosTmp As Integer

    ''' <summary>
    ''' Channel whose name and color Panel1 is editing; the commit paths write TextBox1 and Label2
    ''' back into Chan(ChanSel).
    ''' </summary>
    Dim ChanSel As Integer

    ''' <summary>
    ''' ColorTraces draws each trace in its channel color instead of TraceColor; ColorChann fills
    ''' each channel row with its color reduced by ColorChanDarken per component, floored at 0.
    ''' </summary>
    Public ColorTraces As Boolean = True
    Public ColorChann As Boolean = False
    Public ColorChanDarken As Integer = 100

    Public GridColor As Color = Color.FromArgb(50, 50, 50)
    Public TraceColor As Color = Color.FromArgb(50, 255, 50)
    Public ChanColor As Color = Color.FromArgb(0, 0, 0)
    Public MapHColor As Color = Color.FromArgb(0, 100, 0)
    Public MapLColor As Color = Color.FromArgb(100, 0, 0)
    Public MapTColor As Color = Color.FromArgb(200, 200, 100)

    ''' <summary>
    ''' Five slots; Form1_Load fills indexes 0 to 3.
    ''' </summary>
    Dim ImgTrig(4) As Bitmap
    Dim ImgMarker As Bitmap
    Dim ImgChanMask As Bitmap
    Dim ImgMarkerTmp As New Bitmap(40, 40)

    Dim m As Graphics

    ''' <summary>
    ''' Port scan state for Timer1_Tick: ConNum is the COM number being probed, ConSuc is set once a
    ''' port answers "P", and ConIdent holds the identification text.
    ''' </summary>
    Dim ConNum As Integer
    Dim ConState As Integer
    Dim ConProg As Integer
    Dim ConSuc As Boolean

    Dim ConTimeout As Integer
    Dim ConIdent As String

    ''' <summary>
    ''' Sent to the device after the "C" command in Button2_Click.
    ''' </summary>
    Dim SampRate As Integer
    Dim SampSize As Integer


    Dim g As Graphics
    Dim pb As Graphics

    ''' <summary>
    ''' Back buffers for PbWave and PbChan; the Paint handlers copy them so a repaint needs no full
    ''' redraw.
    ''' </summary>
    Dim ScrnBuffW As Bitmap
    Dim ScrnBuffC As Bitmap

    ''' <summary>
    ''' Overview image of the whole capture; RedrawMinimap rebuilds it, while each RedrawTraces only
    ''' copies it.
    ''' </summary>
    Dim Minimap As Bitmap

    ''' <summary>
    ''' Sets the initial view and two sample markers, then draws the minimap before the traces,
    ''' because RedrawTraces copies Minimap.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DispPos = 0
        DispZoom = 5

        Marker(0).Position = 1000
        Marker(0).Color = Color.Aqua

        Marker(1).Position = 900
        Marker(1).Color = Color.Red

        ' Default names Chan1 to Chan8, an amber color, and Triger -1 (no icon).
        For i As Integer = 0 To 7
            Chan(i).Name = "Chan" & i + 1
            Chan(i).Color = Color.FromArgb(255, 190, 0)
            Chan(i).Triger = -1
        Next i


        ' Chan(1) shows ImgTrig(3) and Chan(4) shows ImgTrig(1).
        Chan(1).Triger = 3
        Chan(4).Triger = 1


        ImgTrig(0) = My.Resources.TrigIsL
        ImgTrig(1) = My.Resources.TrigIsH
        ImgTrig(2) = My.Resources.TrigEdgeL
        ImgTrig(3) = My.Resources.TrigEdgeH

        ImgMarker = My.Resources.marker
        ImgChanMask = My.Resources.chanmask

        Application.DoEvents()

        RedrawMinimap()
        RedrawTraces()
        RedrawChan()
    End Sub


    ''' <summary>
    ''' Keeps the form at least 800 by 450 and PbWave 170 pixels narrower than the form, then
    ''' redraws everything, since the buffers and Minimap are sized from PbWave.Width.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Width < 800 Then Me.Width = 800
        If Me.Height < 450 Then Me.Height = 450

        PbLogo.Left = Me.Width - PbLogo.Width - 15
        PbWave.Width = Me.Width - 170

        Application.DoEvents()
        ' From here, an error raised in a redraw is skipped and the next statement runs.
        On Error Resume Next
        RedrawMinimap()
        RedrawTraces()
        RedrawChan()
    End Sub

    ''' <summary>
    ''' Builds the overview strip: one pixel column per Scale samples for each channel, colored low,
    ''' high or transition. A column counts as steady only if every sample checked equals the level
    ''' carried over from the previous column. At the first differing sample, the column is colored
    ''' MapTColor and that sample's level becomes the carried level.
    ''' </summary>
    Friend Sub RedrawMinimap()
        Dim ChanStateC As Integer
        Dim ChanState As Integer
        Dim PosPx As Integer

        If Minimap IsNot Nothing Then Minimap.Dispose()
        Minimap = New Bitmap(PbWave.Width, DispMinimapSize)
        g = Graphics.FromImage(Minimap)

        ' Samples per overview column; with DispEnd 10000 and a 630-pixel width, this is about
        ' 15.87.
        Dim Scale As Single = DispEnd / PbWave.Width

        Dim PosX As Single
        Dim PosXC As Single
        Dim PenM As New Pen(Color.Green)
        Dim PenMarker As New Pen(Color.Aqua)

        g.Clear(Color.Black)

        ' The carried level starts from sample 0 for each channel.
        For Y As Integer = 0 To 7
            ChanState = (TmpDat(0) >> Y) And 1

            For PosX = 0 To PbWave.Width - 1

                For PosXC = 0 To Scale
                    ChanStateC = (TmpDat(PosXC + PosX * Scale) >> Y) And 1
                    If ChanStateC <> ChanState Then
                        ChanState = 2
                        Exit For
                    End If
                Next PosXC


                Select Case (ChanState)
                    Case 0
                        PenM.Color = MapLColor
                    Case 1
                        PenM.Color = MapHColor
                    Case 2
                        PenM.Color = MapTColor
                        ChanState = ChanStateC

                End Select
                ' A 1-by-1 outline rectangle covers 2 by 2 pixels, which leaves a one-pixel gap
                ' between channels 3 pixels apart.
                g.DrawRectangle(PenM, PosX, Y * 3, 1, 1)
            Next PosX
        Next Y

        ' Marker line at Position / Scale; with Scale 15.87, a marker at 1000 lands at x 63. The
        ' 50-pixel line is clipped to the 30-pixel bitmap.
        For i As Integer = 0 To 100
            If Marker(i).Position > 0 And Marker(i).Position < DispEnd Then
                PenMarker.Color = Marker(i).Color
                PosPx = Marker(i).Position / Scale
                g.DrawLine(PenMarker, PosPx, 0, PosPx, 50)
            End If
        Next i

        g.Dispose()
        PenM.Dispose()
        PenMarker.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the wave view: the eight traces from sample DispPos at DispZoom pixels a sample, in
    ''' the rows of RedrawChan, the markers, and the overview strip with the visible window on it.
    ''' </summary>
    Friend Sub RedrawTraces()
        Dim ChanState As Integer
        Dim PosX As Single
        Dim RunX As Single
        Dim PosY As Integer
        Dim LevelY As Integer
        Dim PosPx As Integer

        ' The timer redraws every second: the last buffer is released here, and this redraw's
        ' drawing objects at the end.
        If ScrnBuffW IsNot Nothing Then ScrnBuffW.Dispose()
        pb = PbWave.CreateGraphics
        ScrnBuffW = New Bitmap(PbWave.Width, PbWave.Height, pb)

        g = Graphics.FromImage(ScrnBuffW)

        Dim Pen As New Pen(GridColor)
        Dim PenT As New Pen(TraceColor)
        Dim PenMarker As New Pen(Color.Aqua)

        ' Scale is the number of samples visible and Scale3 the samples per overview pixel, as
        ' PbWave_MouseMove measures them.
        Dim Scale As Single = PbWave.Width / DispZoom
        Dim Scale3 As Single = DispEnd / PbWave.Width
        ' One past the last visible sample, clamped to DispEnd: at DispPos 0, zoom 5 and width
        ' 630, Scale is 126 and SampEnd is 127. Reaching i = SampEnd closes the last level line.
        Dim SampEnd As Integer = DispPos + Scale + 1
        If SampEnd > DispEnd Then SampEnd = DispEnd

        g.Clear(Color.Black)
        g.SmoothingMode = Drawing2D.SmoothingMode.None

        For Ch As Integer = 0 To 7
            PosY = Ch * ChGridSize + DispOfset
            g.DrawLine(Pen, 0, PosY, PbWave.Width, PosY)

            If ColorTraces Then PenT.Color = Chan(Ch).Color Else PenT.Color = TraceColor

            ' A level is drawn as one line up to the next edge: high 5 pixels below the row's top,
            ' low 5 pixels above its bottom.
            RunX = 0
            ChanState = (TmpDat(DispPos) >> Ch) And 1
            For i As Integer = DispPos To SampEnd
                If i = SampEnd OrElse ((TmpDat(i) >> Ch) And 1) <> ChanState Then
                    PosX = (i - DispPos) * DispZoom
                    ' With ChGridSize 30, level 1 gives PosY + 5 and level 0 gives PosY + 25.
                    LevelY = PosY + ChGridSize - 5 - ChanState * (ChGridSize - 10)
                    g.DrawLine(PenT, RunX, LevelY, PosX, LevelY)
                    ' The vertical edge is drawn only at a real change, not where the view ends.
                    If i < SampEnd Then g.DrawLine(PenT, PosX, PosY + 5, PosX, PosY + ChGridSize - 5)
                    ' The channel value is one bit, so a change can only be a flip.
                    ChanState = ChanState Xor 1
                    RunX = PosX
                End If
            Next i
        Next Ch
        g.DrawLine(Pen, 0, 8 * ChGridSize + DispOfset, PbWave.Width, 8 * ChGridSize + DispOfset)

        ' Markers as RedrawMinimap takes them: a line through the band and the rows, and the marker
        ' image in the band above DispOfset where PbWave_MouseDown grabs it.
        For i As Integer = 0 To 100
            If Marker(i).Position > 0 And Marker(i).Position < DispEnd Then
                PenMarker.Color = Marker(i).Color
                PosPx = (Marker(i).Position - DispPos) * DispZoom
                g.DrawLine(PenMarker, PosPx, 0, PosPx, 8 * ChGridSize + DispOfset)
                g.DrawImage(ImgMarker, PosPx - ImgMarker.Width \ 2, DispOfset - ImgMarker.Height)
            End If
        Next i

        g.DrawImage(Minimap, 0, DispMinimapPos)
        PenMarker.Color = Color.White
        ' Visible-window box on the overview: with Scale3 15.87 and Scale 126, it is about 7.9
        ' pixels wide, starting at DispPos / 15.87.
        g.DrawRectangle(PenMarker, DispPos / Scale3, DispMinimapPos, Scale / Scale3, DispMinimapSize - 1)

        ' ScrnBuffW stays alive after this so PbWave_Paint can copy it.
        pb.DrawImage(ScrnBuffW, New Point(0, 0))
        g.Dispose()
        pb.Dispose()
        Pen.Dispose()
        PenT.Dispose()
        PenMarker.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the channel column: for each row, a background fill, the mask image scaled to 150 by
    ''' 30, the top grid line, the name and the optional trigger icon.
    ''' </summary>
    Friend Sub RedrawChan()

        ' The timer redraws every second: the last buffer is released here, and this redraw's
        ' drawing objects at the end.
        If ScrnBuffC IsNot Nothing Then ScrnBuffC.Dispose()
        pb = PbChan.CreateGraphics
        ScrnBuffC = New Bitmap(PbChan.Width, PbChan.Height, pb)

        g = Graphics.FromImage(ScrnBuffC)

        Dim Pen As New Pen(GridColor)
        Dim PenT As New Pen(TraceColor)

        Dim font As New Font("Arial", 12)
        Dim brush As New SolidBrush(Color.White)
        Dim BrushChan As New SolidBrush(ChanColor)


        Pen.Width = 1

        g.Clear(Color.Black)
        g.SmoothingMode = Drawing2D.SmoothingMode.None


        For Ch As Integer = 0 To 7
            If ColorChann Then
                ' Darkening example: (255, 190, 0) with ColorChanDarken 100 becomes (155, 90, 0).
                ' Without ColorChann, the brush keeps ChanColor.
                BrushChan.Color = Color.FromArgb(OverZero(Chan(Ch).Color.R - ColorChanDarken), OverZero(Chan(Ch).Color.G - ColorChanDarken), OverZero(Chan(Ch).Color.B - ColorChanDarken))
            End If
            g.FillRectangle(BrushChan, 0, Ch * ChGridSize + DispOfset, PbChan.Width, ChGridSize)

            g.DrawImage(ImgChanMask, 0, Ch * ChGridSize + DispOfset, 150, 30)
            g.DrawLine(Pen, 0, Ch * ChGridSize + DispOfset, PbChan.Width, Ch * ChGridSize + DispOfset)
            g.DrawString(Chan(Ch).Name, font, brush, 0, Ch * ChGridSize + DispOfset + 5)

            ' Triger values 0 to 3 select an icon. The value -1 draws none.
            If Chan(Ch).Triger >= 0 And Chan(Ch).Triger < 4 Then
                g.DrawImage(ImgTrig(Chan(Ch).Triger), 120, Ch * ChGridSize + DispOfset, 30, 30)
            End If
        Next Ch
        g.DrawLine(Pen, 0, 8 * ChGridSize + DispOfset, PbChan.Width, 8 * ChGridSize + DispOfset)


        pb.DrawImage(ScrnBuffC, New Point(0, 0))
        g.Dispose()
        pb.Dispose()
        Pen.Dispose()
        PenT.Dispose()
        font.Dispose()
        brush.Dispose()
        BrushChan.Dispose()

    End Sub

    ''' <summary>
    ''' Floors negative values at 0, for example -40 becomes 0; used for color components and for
    ''' the pan limits.
    ''' </summary>
    Function OverZero(ByVal value As Integer) As Integer
        If value > 0 Then Return value Else Return 0
    End Function

    ''' <summary>
    ''' Redraws traces and channel names but not the minimap, which RedrawMinimap updates on load,
    ''' resize, mouse-up and capture.
    ''' </summary>
    Private Sub StartTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartTimer.Tick
        RedrawTraces()
        RedrawChan()
    End Sub

    Private Sub PbWave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PbWave.Click

    End Sub

    Private Sub Form1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If MouseInPbWave Then
            ' One forward notch (120 or more) zooms in, and anything else zooms out.
            If e.Delta >= 120 Then WaveZoomIn() Else WaveZoomOut()
        End If
    End Sub

    ''' <summary>
    ''' Steps the zoom down by 0.1 below 2, by 1 below 10, and by 5 otherwise, then shifts DispPos
    ''' so the sample under the cursor stays put. The shift works out to DispPos + x/old - x/new:
    ''' with DispPos 100, x 300 and zoom 5 to 4, that is 100 + 60 - 75 = 85, and sample 160 stays
    ''' under the cursor.
    ''' </summary>
    Private Sub WaveZoomOut()

        Dim MouseXZoomSec
        Dim PomZoom As Single = DispZoom
        If DispZoom > 0.1 Then
            If DispZoom < 2 Then
                DispZoom = DispZoom - 0.1
            ElseIf DispZoom < 10 Then
                DispZoom = DispZoom - 1
            Else
                DispZoom = DispZoom - 5
            End If
            MouseXZoomSec = MouseXWave / DispZoom
            DispPos = (DispPos + (MouseXZoomSec * (DispZoom / PomZoom))) - MouseXZoomSec
            If DispPos < 0 Then DispPos = 0
        End If
        RedrawTraces()
    End Sub

    ''' <summary>
    ''' Mirror of WaveZoomOut with steps of 0.1 below 1, 1 below 10 and 5 up to 100. Zooming 5 to 6
    ''' at x 300 from DispPos 100 gives 100 + 60 - 50 = 110, which keeps sample 160 under the
    ''' cursor.
    ''' </summary>
    Private Sub WaveZoomIn()

        Dim MouseXZoomSec
        Dim PomZoom As Single = DispZoom
        If DispZoom < 100 Then
            If DispZoom < 1 Then
                DispZoom = DispZoom + 0.1
            ElseIf DispZoom < 10 Then
                DispZoom = DispZoom + 1
            Else
                DispZoom = DispZoom + 5
            End If

            MouseXZoomSec = MouseXWave / DispZoom
            DispPos = DispPos + (MouseXZoomSec * (DispZoom / PomZoom)) - MouseXZoomSec
            If DispPos < 0 Then DispPos = 0
        End If

        RedrawTraces()
    End Sub


    Private Sub PbWave_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PbWave.MouseDown
        ClickX = e.X
        ClickY = e.Y

        ' Vertical bands: the trace area between DispOfset and the overview strip pans, the overview
        ' strip selects a position, and the band above DispOfset grabs markers.
        If ClickY > DispOfset And ClickY < DispMinimapPos Then
            DispPosTmp = DispPos
            MouseDownWave = True
        ElseIf ClickY > DispMinimapPos And ClickY < DispMinimapPos + DispMinimapSize Then
            MouseDownMap = True
        ElseIf ClickY < DispOfset Then
            Dim Poz As Integer
            Dim ScaleX As Single
            Dim ScaleMarkX As Single
            ' ScaleMarkX works out to DispZoom pixels per sample, so MousePos is the sample under
            ' the click.
            ScaleX = (PbWave.Width / DispZoom)
            ScaleMarkX = PbWave.Width / ScaleX

            Dim MousePos As Integer

            MousePos = DispPos + (ClickX / ScaleMarkX)

            ' A marker within 10 pixels is grabbed (at zoom 5, within 2 samples). The loop runs to
            ' the end, so the highest-indexed match wins.
            For i As Integer = 0 To 100
                Poz = Math.Abs(Marker(i).Position - MousePos)
                If Poz < 10 / ScaleMarkX Then
                    MouseDownMarkIndex = i
                    MouseDownMark = True
                End If
            Next i
        End If

    End Sub

    Private Sub PbWave_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PbWave.MouseEnter
        MouseInPbWave = True
    End Sub

    Private Sub PbWave_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PbWave.MouseLeave
        MouseInPbWave = False
    End Sub

    ''' <summary>
    ''' Records the pointer for the zoom methods, then applies whichever drag PbWave_MouseDown
    ''' started.
    ''' </summary>
    Private Sub PbWave_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PbWave.MouseMove
        Dim Scale As Single
        Dim Scale3 As Single
        Dim PosX As Integer

        Dim ScaleX As Single
        Dim ScaleMarkX As Single
        Dim MousePos As Integer

        MouseXWave = e.Location.X
        MouseYWave = e.Location.Y


        If MouseDownWave Then
            Scale = PbWave.Width / DispZoom
            ' Dragging 50 pixels left at zoom 5 moves the view 10 samples later.
            DispPos = DispPosTmp + ((ClickX - e.Location.X) / DispZoom)
            If DispPos < 0 Then DispPos = 0
            ' Scale is the number of samples visible. This keeps the right edge of the view within
            ' the capture, and a capture shorter than the view is shown from sample 0.
            If DispPos > DispEnd - Scale Then DispPos = OverZero(DispEnd - Scale)
            RedrawTraces()
            PbWave.Cursor = Cursors.Hand
        End If

        If MouseDownMap Then
            Scale3 = DispEnd / PbWave.Width
            Scale = PbWave.Width / DispZoom
            ' Centers the view window on the cursor: with Scale 126 and Scale3 15.87, a cursor at
            ' x 100 gives PosX 96 and DispPos about 1523.
            PosX = OverZero(MouseXWave - (Scale / Scale3 / 2))

            DispPos = PosX * Scale3

            If DispPos > DispEnd - Scale Then DispPos = OverZero(DispEnd - Scale)
            RedrawTraces()
            PbWave.Cursor = Cursors.Hand
        End If

        If MouseDownMark Then


            ScaleX = (PbWave.Width / DispZoom)
            ScaleMarkX = PbWave.Width / ScaleX


            ' The marker moves to the sample under the cursor, by the same arithmetic as the grab.
            MousePos = DispPos + (MouseXWave / ScaleMarkX)
            Marker(MouseDownMarkIndex).Position = MousePos
            RedrawTraces()
            PbWave.Cursor = Cursors.Hand
        End If


    End Sub

    ''' <summary>
    ''' Ends every drag and rebuilds Minimap, so moved markers and the new view reach the overview
    ''' on the next RedrawTraces.
    ''' </summary>
    Private Sub PbWave_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PbWave.MouseUp
        MouseDownWave = False
        MouseDownMap = False
        MouseDownMark = False
        PbWave.Cursor = Cursors.Arrow
        RedrawMinimap()
    End Sub

    Private Sub PbWave_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PbWave.Paint
        e.Graphics.DrawImage(ScrnBuffW, 0, 0)
    End Sub

    Private Sub PbChan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PbChan.Click

    End Sub

    Private Sub PbChan_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PbChan.MouseUp
        Dim ClickedChan As Integer
        ' Rows are ChGridSize high, starting DispOfset below the top. Rows 0 to 7 are the channels.
        ClickedChan = (e.Y - DispOfset) \ ChGridSize
        If ClickedChan < 0 Or ClickedChan > 7 Then Exit Sub

        ' Commits the open edit to the previously selected channel before switching.
        If Panel1.Visible Then
            Chan(ChanSel).Name = TextBox1.Text
            Chan(ChanSel).Color = Label2.BackColor
            Application.DoEvents()
            Panel1.Hide()
            RedrawChan()
        End If

        ChanSel = ClickedChan

        Label2.BackColor = Chan(ClickedChan).Color
        TextBox1.Text = Chan(ClickedChan).Name

        ' Panel1 sits in the form, so PbChan.Top is added to the row's top.
        Panel1.Top = ClickedChan * ChGridSize + DispOfset + PbChan.Top
        Panel1.Show()

    End Sub

    Private Sub PbChan_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PbChan.Paint
        e.Graphics.DrawImage(ScrnBuffC, 0, 0)
    End Sub

    Private Sub PbCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' One probe step per tick: if the open port has answered "P", it requests identification with
    ''' "I" and stops the timer. Otherwise it moves on to the next number, opens COM&lt;ConNum&gt;,
    ''' sends "P" and returns, and the reply is checked on a later tick. The scan gives up past
    ''' COM10, and a port that fails to open moves on within the same tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Do
            Application.DoEvents()
            If ConNum > 10 Then
                ConSuc = False
                Timer1.Enabled = False
                Label1.Text = "Not found!"
                Exit Do
            End If

            If Com.IsOpen Then
                If Com.BytesToRead > 0 Then
                    If ChrW(Com.ReadChar) = "P" Then
                        Timer1.Enabled = False
                        ConSuc = True

                        Label1.Text = "Connected COM" & ConNum
                        Com.Write("I")
                        Threading.Thread.Sleep(200)
                        Me.Refresh()
                        ' The first reply byte is consumed, and ConIdent keeps the text that
                        ' follows it.
                        ConIdent = Com.ReadChar
                        ConIdent = Com.ReadExisting
                        Label1.Text = "Connected COM" & ConNum & vbCrLf & ConIdent
                        Exit Do

                    Else
                        Label1.Text = "Err resp at COM" & ConNum
                        ConNum = ConNum + 1
                    End If
                Else
                    Label1.Text = "No resp at COM" & ConNum
                    ConNum = ConNum + 1
                End If
            End If
            Com.Close()

            Com.PortName = "COM" & ConNum
            Try
                Com.Open()
            Catch ex As Exception
                Label1.Text = "Err at COM" & ConNum
                ConNum = ConNum + 1
                Application.DoEvents()
                Continue Do
            End Try

            Do While Com.IsOpen = False
            Loop
            Com.Write("P")
            Exit Do
        Loop


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The scan starts with no port open, so a device already connected on COM1 is probed again.
        Com.Close()
        ' Restarts the scan at COM1; ConIdent shows "None" until identification is read.
        ConNum = 1
        ConSuc = False
        ConIdent = "None"
        Timer1.Enabled = True
    End Sub


    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DispZoom = 0.1
        RedrawTraces()
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Opens the color dialog seeded with the current color; OK commits the name and color, closes
    ''' the panel and redraws, while Cancel leaves the panel open.
    ''' </summary>
    Private Sub Label2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        Dim ColorDial As New ColorDialog

        ColorDial.Color = Label2.BackColor

        If ColorDial.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Label2.BackColor = ColorDial.Color
            Chan(ChanSel).Name = TextBox1.Text
            Chan(ChanSel).Color = Label2.BackColor
            Panel1.Hide()
            Application.DoEvents()
            RedrawChan()
            RedrawTraces()
        End If

    End Sub

    ''' <summary>
    ''' Commits the panel's name and color, the same as pressing Enter in TextBox1.
    ''' </summary>
    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Chan(ChanSel).Name = TextBox1.Text
        Chan(ChanSel).Color = Label2.BackColor
        Panel1.Hide()
        Application.DoEvents()
        RedrawChan()
        RedrawTraces()
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            Chan(ChanSel).Name = TextBox1.Text
            Chan(ChanSel).Color = Label2.BackColor
            Panel1.Hide()
            Application.DoEvents()
            RedrawChan()
            RedrawTraces()
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub


    ''' <summary>
    ''' Shows Options centered over this form and keeps this form from taking input while it is
    ''' open.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Options.Show()
        Options.Left = Me.Left + Me.Width \ 2 - Options.Width \ 2
        Options.Top = Me.Top + Me.Height \ 2 - Options.Height \ 2
        Me.Enabled = False
        Application.DoEvents()
        RedrawChan()
        RedrawTraces()
    End Sub

    ''' <summary>
    ''' Capture: sends "C" with SampRate and SampSize, and after 100 ms scans the reply for a "C"
    ''' acknowledgement. It then waits for "D" followed by a low-then-high length, reads that many
    ''' bytes into TmpDat, and expects a closing "D". Every failure path reaches L1, which restores
    ''' the button.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Ansr As Char

        On Error GoTo L1
        Button2.Enabled = False
        Button2.Text = "Initialising"

        Com.Write("C")
        Com.Write(SampRate)
        Com.Write(SampSize)

        Me.Refresh()
        Threading.Thread.Sleep(100)
        If Com.BytesToRead > 0 Then
            Do
                Ansr = ChrW(Com.ReadChar)
            Loop While ((Ansr <> "C") AndAlso (Com.BytesToRead > 0))
            If Ansr <> "C" Then GoTo L1
        Else
            MsgBox("Communication error!")
            GoTo L1
        End If
        Button2.Text = "Capturing..."
        Button6.Visible = True
        Me.Refresh()

        Dim DatSize As UInt32

        DatSize = 0
        While Com.BytesToRead < 3
            Threading.Thread.Sleep(1)
            Application.DoEvents()
        End While

        ' Example: the bytes "D", 0x10, 0x27 give 16 + (39 << 8) = 10000 samples.
        If ChrW(Com.ReadChar) = "D" Then
            DatSize = Com.ReadByte()
            DatSize = DatSize + (Com.ReadByte << 8)
        End If

        ' The device sends the samples followed by one trailing "D". The samples are read as they
        ' arrive, as the port may hold fewer bytes than the block, until they and that closing byte
        ' are in; a second in which nothing arrives ends the wait as a communication error.
        Dim DatRead As Integer
        Dim DatIdle As Integer
        While (DatRead < DatSize Or Com.BytesToRead < 1) And DatIdle < 100
            If Com.BytesToRead > 0 Then
                DatRead = DatRead + Com.Read(TmpDat, DatRead, DatSize - DatRead)
                DatIdle = 0
            Else
                Threading.Thread.Sleep(10)
                DatIdle = DatIdle + 1
            End If
            Application.DoEvents()
        End While

        ' DatIdle reaching 100 means 100 consecutive 10 ms waits with no data.
        If DatIdle = 100 OrElse ChrW(Com.ReadChar) <> "D" Then
            MsgBox("Communication error!")
        Else
            ' DispPos is left as it was; the overview and traces are rebuilt for the new length.
            DispEnd = DatSize
            RedrawMinimap()
            RedrawTraces()
        End If
' The success, error-message and jump paths all end here, restoring the Capture button.
L1:
        Button6.Visible = False
        Button2.Enabled = True
        Button2.Text = "Capture"
    End Sub
End Class
