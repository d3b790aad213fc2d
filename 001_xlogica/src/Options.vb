''' <summary>
''' Lets the user choose grid, trace and channel colours and writes them into MainWindow's shared
''' fields. Load copies the current values into three controls whose Text doubles as a flag: empty
''' means BackColor holds a chosen colour, and "Use channel" means per-channel colouring.
''' ApplySettings reads that flag back. Button2 applies and hides, while Button1 only hides, and
''' both re-enable and focus MainWindow, as closing the form does.
''' </summary>
Public Class Options

    Private Sub Options_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MainWindow.Enabled = True
        MainWindow.Select()
    End Sub

    ''' <summary>
    ''' Black is only a display placeholder in "Use channel" mode. ApplySettings never stores it.
    ''' </summary>
    Private Sub Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ColGrid.BackColor = MainWindow.GridColor
        If MainWindow.ColorTraces = False Then
            ColTrace.BackColor = MainWindow.TraceColor
            ColTrace.Text = ""
        Else
            ColTrace.BackColor = Color.Black
            ColTrace.Text = "Use channel"
        End If

        If MainWindow.ColorChann = False Then
            ColChan.BackColor = MainWindow.ChanColor
            ColChan.Text = ""
        Else
            ColChan.BackColor = Color.Black
            ColChan.Text = "Use channel"
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ApplySettings()
        Me.Hide()
        MainWindow.Enabled = True
        MainWindow.Select()
    End Sub

    ''' <summary>
    ''' In "Use channel" mode, TraceColor or ChanColor is left untouched, so a colour picked earlier
    ''' survives. For example, red stays in TraceColor while ColorTraces is True.
    ''' </summary>
    Private Sub ApplySettings()
        MainWindow.GridColor = ColGrid.BackColor

        If ColTrace.Text = "" Then
            MainWindow.TraceColor = ColTrace.BackColor
            MainWindow.ColorTraces = False
        Else
            MainWindow.ColorTraces = True
        End If

        If ColChan.Text = "" Then
            MainWindow.ChanColor = ColChan.BackColor
            MainWindow.ColorChann = False
        Else
            MainWindow.ColorChann = True
        End If

    End Sub

    ''' <summary>
    ''' Cancelling the dialog switches to "Use channel" instead of keeping the previous colour, and
    ''' it is the only way to choose that mode here.
    ''' </summary>
    Private Sub ColTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColTrace.Click
        Dim colD As New ColorDialog
        colD.Color = ColTrace.BackColor

        If colD.ShowDialog = Windows.Forms.DialogResult.OK Then
            ColTrace.BackColor = colD.Color
            ColTrace.Text = ""
        Else
            ColTrace.Text = "Use channel"
            ColTrace.BackColor = Color.Black
        End If
    End Sub

    Private Sub ColChan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColChan.Click
        Dim colD As New ColorDialog
        colD.Color = ColChan.BackColor

        If colD.ShowDialog = Windows.Forms.DialogResult.OK Then
            ColChan.BackColor = colD.Color
            ColChan.Text = ""
        Else
            ColChan.Text = "Use channel"
            ColChan.BackColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' The grid has no channel mode, so cancelling keeps its current colour.
    ''' </summary>
    Private Sub ColGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColGrid.Click
        Dim colD As New ColorDialog
        colD.Color = ColGrid.BackColor

        If colD.ShowDialog = Windows.Forms.DialogResult.OK Then
            ColGrid.BackColor = colD.Color
        End If
    End Sub

    ''' <summary>
    ''' Skips ApplySettings, so MainWindow's stored colours stay unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()
        MainWindow.Enabled = True
        MainWindow.Select()
    End Sub
End Class
