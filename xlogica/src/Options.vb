''' <summary>
''' Lets the user choose grid, trace and channel colors for the main window, which is disabled while
''' this form is open and re-enabled when it hides or closes. Each color button both shows the
''' chosen color and, through its text, marks the mode: empty text means a fixed color, while "Use
''' channel" on black means per-channel coloring. Load copies the main window's settings into the
''' buttons, the click handlers edit only the buttons, and Apply writes them back through
''' ApplySettings and then redraws.
''' </summary>
Public Class Options

    ' Options window closes
    Private Sub Options_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Return control to main window
        MainWindow.Enabled = True
        MainWindow.Select()

    End Sub


    ' Options form loads
    Private Sub Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ColGrid.BackColor = MainWindow.GridColor

        ' In channel mode the stored TraceColor is not shown, and it stays unchanged in the main
        ' window.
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

    ' User clicks "Apply"
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Send preferences to main window
        ApplySettings()

        ' Return control to main window
        Me.Hide()
        MainWindow.Enabled = True
        MainWindow.Select()

        ' Redraw affected components
        MainWindow.RedrawMinimap()
        ' The redraws come after ApplySettings, so they use the new colors and modes.
        MainWindow.RedrawTraces()
        MainWindow.RedrawChan()

    End Sub


    ' Send preferences to main window
    Private Sub ApplySettings()

        MainWindow.GridColor = ColGrid.BackColor

        ' The button text, not its color, decides the mode, so a black custom color with empty
        ' text still counts as a fixed trace color.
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


    ' User wants to change trace color
    Private Sub ColTrace_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles ColTrace.Click

        Dim ColDial As New ColorDialog
        ColDial.Color = ColTrace.BackColor

        If ColDial.ShowDialog = Windows.Forms.DialogResult.OK Then
            ColTrace.BackColor = ColDial.Color
            ColTrace.Text = ""
        Else
            ' Cancelling the dialog does not restore the previous color; it switches the button to
            ' channel mode.
            ColTrace.Text = "Use channel"
            ColTrace.BackColor = Color.Black
        End If

    End Sub


    ' User wants to change channel color
    Private Sub ColChan_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles ColChan.Click

        Dim ColDial As New ColorDialog
        ColDial.Color = ColChan.BackColor

        If ColDial.ShowDialog = Windows.Forms.DialogResult.OK Then
            ColChan.BackColor = ColDial.Color
            ColChan.Text = ""
        Else
            ColChan.Text = "Use channel"
            ColChan.BackColor = Color.Black
        End If

    End Sub


    ' User wants to change grid color
    Private Sub ColGrid_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles ColGrid.Click

        Dim ColDial As New ColorDialog
        ColDial.Color = ColGrid.BackColor

        ' Grid has no channel mode, so cancelling the dialog keeps the current color.
        If ColDial.ShowDialog = Windows.Forms.DialogResult.OK Then
            ColGrid.BackColor = ColDial.Color
        End If

    End Sub


    ' User wants to cancel
    Private Sub Button1_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Button1.Click

        ' ApplySettings is not called, so the main window's colors and modes stay as they were.
        Me.Hide()
        MainWindow.Enabled = True
        MainWindow.Select()

    End Sub
End Class
