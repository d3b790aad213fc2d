Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Connect and Capture through MainWindow's own buttons and timer, against the device stand-in
''' (stubs/device) on a pseudo-terminal named COMn in the working directory.
''' </summary>
Public Class DeviceTests

    ''' <summary>
    ''' Writes the samples to samples.bin in the working directory and starts socat with a
    ''' pseudo-terminal linked at the port name, with the device program on its other end. It waits
    ''' up to 5 seconds for the link to appear, then runs body on a fresh UI thread. The Finally
    ''' ends socat and deletes the link even when body throws, so the next test can take the same
    ''' port name.
    ''' </summary>
    Private Shared Sub WithDevice(ByVal port As String, ByVal samples() As Byte, ByVal body As Action)
        Dim link As String = Path.Combine(Environment.CurrentDirectory, port)
        Dim data As String = Path.Combine(Environment.CurrentDirectory, "samples.bin")
        ' The device reads this file again at each "C", so rewriting it later inside body changes
        ' what the next capture returns.
        File.WriteAllBytes(data, samples)
        Dim device As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "device.exe")
        ' The EXEC command is quoted so that mono, the device path and the data path reach socat
        ' as one command. raw and echo=0 stop the terminal from translating bytes or echoing
        ' MainWindow's commands back into its reads.
        Dim socat As Process = Process.Start(New ProcessStartInfo("socat", "PTY,link=" & link & ",raw,echo=0 EXEC:""mono " & device & " " & data & """") With {.UseShellExecute = False})
        Try
            Dim until As Date = Now.AddSeconds(5)
            ' If the link never appears, the loop gives up after 5 seconds and body still runs, so
            ' the test fails on its own assertions.
            Do While Not File.Exists(link) AndAlso Now < until
                Threading.Thread.Sleep(20)
            Loop
            OnUiThread(body)
        Finally
            ' WaitForExit makes sure socat has ended before the link is deleted.
            socat.Kill()
            socat.WaitForExit()
            File.Delete(link)
        End Try
    End Sub

    <Fact>
    Public Sub ReconnectFindsTheDeviceAndShowsItsIdentity()
        ' One zero sample is enough here, because only the "P" and "I" exchanges take place.
        WithDevice("COM4", {0}, Sub()
                                    Dim w As MainWindow = ShowMain()
                                    w.Button1.PerformClick()
                                    ' Reconnect runs through Timer1 ticks, so messages are pumped
                                    ' until Label1 reports a connection, for at most 5 seconds.
                                    PumpUntil(Function() w.Label1.Text.StartsWith("Connected"), 5000)
                                    Assert.Equal("Connected COM4" & vbCrLf & "Stand-in", w.Label1.Text)
                                    ' Once the device is found, the search timer is expected to
                                    ' have stopped.
                                    Assert.False(w.Timer1.Enabled)
                                End Sub)
    End Sub

    <Fact>
    Public Sub ReconnectWithNoDeviceEndsInNotFound()
        ' Without WithDevice there is no pseudo-terminal. The test waits for Timer1 to stop and
        ' then expects the not-found text.
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       w.Button1.PerformClick()
                       PumpUntil(Function() Not w.Timer1.Enabled, 5000)
                       Assert.Equal("Not found!", w.Label1.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub CaptureBringsTheSamplesIntoTheView()
        ' Sample i is (i \ 4) Mod 256, so each value repeats four times. Bit 0 is then 0 for
        ' samples 0 to 3 and 1 for samples 4 to 7, the pattern the pixel checks below rely on.
        Dim samples(2999) As Byte
        For i As Integer = 0 To samples.Length - 1
            samples(i) = CByte((i \ 4) Mod 256)
        Next
        WithDevice("COM1", samples, Sub()
                                        Dim w As MainWindow = ShowMain()
                                        w.Button1.PerformClick()
                                        PumpUntil(Function() w.Label1.Text.StartsWith("Connected"), 5000)
                                        w.Button2.PerformClick()

                                        ' No pumping follows PerformClick, so the capture is
                                        ' expected to be complete when the click returns: DispEnd
                                        ' equals the count and TmpDat begins with the bytes sent.
                                        Assert.Equal(3000, GetField(w, "DispEnd"))
                                        Assert.Equal(samples, CType(GetField(w, "TmpDat"), Byte()).Take(3000).ToArray())
                                        ' Channel 0 is low for samples 0 to 3 and high for 4 to 7, 5 pixels a sample.
                                        Dim chanColor As Integer = Color.FromArgb(255, 190, 0).ToArgb()
                                        ' At 5 pixels a sample, x = 10 is sample 2, which is low
                                        ' and drawn at y = 75. x = 30 is sample 6, which is high
                                        ' and drawn at y = 55.
                                        Assert.Equal({chanColor, chanColor}, {Pixel(w, 10, 75), Pixel(w, 30, 55)})
                                        ' After the capture, Button2 is expected back as an
                                        ' enabled "Capture" button, with Button6 hidden.
                                        Assert.Equal({"Capture", "True", "False"}, {w.Button2.Text, w.Button2.Enabled.ToString(), w.Button6.Visible.ToString()})

                                        ' Reconnect while connected on COM1 finds it again.
                                        w.Button1.PerformClick()
                                        ' The test waits on Timer1 rather than on the label,
                                        ' because the label already reads "Connected COM1" from
                                        ' the first connect.
                                        PumpUntil(Function() Not w.Timer1.Enabled, 5000)
                                        Assert.Equal("Connected COM1" & vbCrLf & "Stand-in", w.Label1.Text)

                                        ' The largest count: more samples than the port holds at once, and an overview
                                        ' built to its last pixel, where every channel is low.
                                        Dim full(65534) As Byte
                                        ' This relative path resolves in the working directory, so
                                        ' it is the same file WithDevice gave the device.
                                        File.WriteAllBytes("samples.bin", full)
                                        w.Button2.PerformClick()
                                        ' 65535 is the largest count that two bytes can carry.
                                        Assert.Equal(65535, GetField(w, "DispEnd"))
                                        Assert.Equal(full, CType(GetField(w, "TmpDat"), Byte()).Take(65535).ToArray())
                                        ' Every sample is zero, so the overview's pixel near its
                                        ' right end (PbWave.Width - 2, y = 21) is expected in
                                        ' MapLColor.
                                        Assert.Equal(w.MapLColor.ToArgb(), CType(GetField(w, "Minimap"), Bitmap).GetPixel(w.PbWave.Width - 2, 21).ToArgb())
                                    End Sub)
    End Sub

    <Fact>
    Public Sub CaptureWithNoDeviceLeavesTheCapture()
        OnUiThread(Sub()
                       Dim w As MainWindow = ShowMain()
                       w.Button2.PerformClick()
                       ' With no port answering, DispEnd is expected to stay at 10000, its value
                       ' before the click, and Button2 to be usable again.
                       Assert.Equal(10000, GetField(w, "DispEnd"))
                       Assert.Equal({"Capture", "True"}, {w.Button2.Text, w.Button2.Enabled.ToString()})
                   End Sub)
    End Sub
End Class
