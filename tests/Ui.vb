Imports System.Reflection
Imports System.Threading

' The tests share the X display, the serial ports and the working directory: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test on a thread of its own, as the program's UI thread, so that it gets fresh default
''' forms (My.Forms keeps one MainWindow and one Options a thread), and reaches MainWindow's
''' private state by name.
''' </summary>
Module Ui
    Sub OnUiThread(ByVal body As Action)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    body()
                                Catch ex As Exception
                                    failure = ex
                                Finally
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        f.Dispose()
                                    Next
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        If Not t.Join(60000) Then Throw New TimeoutException("The UI thread did not finish in a minute.")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Function Win() As MainWindow
        Return xlogic_a.My.MyProject.Forms.MainWindow
    End Function

    Function GetField(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(target)
    End Function

    Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    ''' <summary>Shows the default MainWindow and lets it load and paint.</summary>
    Function ShowMain() As MainWindow
        Win.Show()
        Pump(100)
        Return Win()
    End Function

    Sub Pump(ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Thread.Sleep(5)
        Loop While Now < until
    End Sub

    Sub SetMarker(ByVal w As MainWindow, ByVal i As Integer, ByVal position As Integer)
        Dim markers As Array = GetField(w, "Marker")
        Dim m As ValueType = markers.GetValue(i)
        m.GetType().GetField("Position").SetValue(m, position)
        markers.SetValue(m, i)
    End Sub

    ''' <summary>Pumps the UI until done() holds or the time is up.</summary>
    Sub PumpUntil(ByVal done As Func(Of Boolean), ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do While Not done() AndAlso Now < until
            Pump(20)
        Loop
    End Sub

    ''' <summary>Raises an event of a control as Windows Forms does, through its On... method.</summary>
    Sub Raise(ByVal target As Control, ByVal name As String, ByVal args As EventArgs)
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    Sub Mouse(ByVal target As Control, ByVal name As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal delta As Integer = 0)
        Raise(target, "OnMouse" & name, New MouseEventArgs(MouseButtons.Left, 1, x, y, delta))
    End Sub

    ''' <summary>Answers the next modal dialog, from a timer, with the button of that text.</summary>
    Sub AnswerDialog(ByVal answer As String)
        Dim t As New System.Windows.Forms.Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   Dim found() As Control = f.Controls.Cast(Of Control).Where(Function(c) TypeOf c Is Button AndAlso c.Text = answer).ToArray()
                                   If f.Modal AndAlso found.Length > 0 Then
                                       t.Stop()
                                       CType(found(0), Button).PerformClick()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    Function Pixel(ByVal w As MainWindow, ByVal x As Integer, ByVal y As Integer) As Integer
        Return CType(GetField(w, "ScrnBuffW"), Bitmap).GetPixel(x, y).ToArgb()
    End Function
End Module
