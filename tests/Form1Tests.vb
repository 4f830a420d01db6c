Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives a real Form1 inside the test process: it raises protected scroll and mouse
''' handlers through reflection, then reads the form's fields and the pixels of its pic1 image.
''' Tests share the process-wide current directory and a blocking Start click, which is why parallel
''' runs are switched off.
''' </summary>
Public Class Form1Tests
    ''' <summary>
    ''' Slider3 lands on HScrollBar4 and Slider4 on HScrollBar3, as Job1 checks. Each entry,
    ''' including the last, ends in CrLf, and point entries are written as "PointN= x/y".
    ''' </summary>
    Private Const Saved As String = "WindowWidth=700" & vbCrLf & "WindowHeight=420" & vbCrLf & "Slider1=1500" & vbCrLf &
        "Slider2=-6000" & vbCrLf & "Slider3=20" & vbCrLf & "Slider4=-30" & vbCrLf & "Point1= 100/50" & vbCrLf & "Point2= 200/40" & vbCrLf

    ''' <summary>
    ''' Each call gets a fresh random folder under the temp path. With Nothing, no SWMT.ini is
    ''' written, so the form starts from its defaults.
    ''' </summary>
    Private Shared Function NewFolder(ini As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        If ini IsNot Nothing Then File.WriteAllText(Path.Combine(dir, "SWMT.ini"), ini)
        Return dir
    End Function

    ' Starts Form1 as the program does, in a folder of its own with the given SWMT.ini (Nothing: none).
    Private Shared Function Open(ini As String) As Form1
        ' Form1 finds SWMT.ini through the current directory, so it must be set before the
        ' constructor runs.
        Environment.CurrentDirectory = NewFolder(ini)
        Dim f As New Form1()
        f.Show()
        ' Pumps the pending messages once, so the shown form has handled them before the test
        ' reads values or pixels.
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Ctl(Of T As Control)(f As Form1, name As String) As T
        ' The True argument searches nested controls too. Index 0 throws if no control has that
        ' name, and CType throws if the control is of another type.
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function White(f As Form1, x As Integer, y As Integer) As Boolean
        ' Compares ARGB integers rather than Color values, because Color equality also compares
        ' names and a pixel read back never equals the named Color.White.
        Return f.pic1.GetPixel(x, y).ToArgb() = Color.White.ToArgb()
    End Function

    ' A user's scroll: the bar's new value, then its Scroll event.
    Private Shared Sub Scroll(f As Form1, name As String, value As Integer)
        Dim bar = Ctl(Of HScrollBar)(f, name)
        ' Setting Value alone does not raise Scroll, and OnScroll is Protected, so it is invoked
        ' through reflection.
        bar.Value = value
        GetType(ScrollBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, {New ScrollEventArgs(ScrollEventType.ThumbPosition, value)})
    End Sub

    Private Shared Sub ClickPicture(f As Form1, x As Integer, y As Integer)
        ' Raises MouseDown as a single left click at (x, y) without moving any real mouse.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ctl(Of PictureBox)(f, "PictureBox1"), {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ' Clicks Start; every half second the next step runs inside the drift, then a click near the right
    ' edge moves the star to the end. Returns whether the run ended by itself.
    Private Shared Function Drift(f As Form1, ParamArray steps() As Action) As Boolean
        Dim i = 0
        ' A WinForms timer ticks on the UI thread, so its steps run while PerformClick below is
        ' still blocked in the drift.
        Dim t As New Timer With {.Interval = 500}
        AddHandler t.Tick, Sub()
                               If i < steps.Length Then
                                   If steps(i) IsNot Nothing Then steps(i)()
                               ElseIf i = steps.Length Then
                                   ClickPicture(f, f.pic1.Width - 3, 10)
                               ElseIf i > steps.Length + 20 Then
                                   f.pixelrunning = False
                               End If
                               i += 1
                           End Sub
        t.Start()
        Ctl(Of Button)(f, "Button1").PerformClick()
        t.Stop()
        ' Counts ticks. With three steps, ticks 0 to 2 run them, tick 3 clicks, and tick 24 (i =
        ' 24 > 23) forces the stop, leaving i = 25 and returning False. A run ending by itself
        ' returns with i at most 24.
        Return i <= steps.Length + 21
    End Function

    ' Clicks Auto and looks at Curve every second; after the given seconds it ends the search itself.
    ' Returns whether Auto ended by itself; still tells whether Curve stood still between two looks.
    Private Shared Function Auto(f As Form1, seconds As Integer, Optional ByRef still As Boolean = False) As Boolean
        ' last starts at Integer.MinValue, so the first look cannot count as standing still.
        Dim ticks = 0, last = Integer.MinValue, stood = False
        Dim t As New Timer With {.Interval = 1000}
        AddHandler t.Tick, Sub()
                               ticks += 1
                               ' OrElse keeps stood True once Curve has repeated between two
                               ' consecutive looks.
                               stood = stood OrElse f.Curve = last
                               last = f.Curve
                               ' From this tick on, every tick writes the same two values again
                               ' until Button4's click returns.
                               If ticks >= seconds Then
                                   f.ShiftX = 100000
                                   f.Curve = -100000
                               End If
                           End Sub
        t.Start()
        Ctl(Of Button)(f, "Button4").PerformClick()
        t.Stop()
        still = stood
        ' True only if the click returned before the timer reached the limit. For example, a
        ' return after 12 of 60 ticks gives True.
        Return ticks < seconds
    End Function

    Private Shared Function Circle(width As Integer, height As Integer, slider2 As Integer, radius As Double, top As Point, ParamArray dxs() As Integer) As String
        Dim ini = "WindowWidth=" & width & vbCrLf & "WindowHeight=" & height & vbCrLf & "Slider2=" & slider2 & vbCrLf
        For n = 1 To dxs.Length
            ' Puts each point on a circle of the given radius whose topmost point is top. y =
            ' top.Y + r − √(r² − dx²). For r = 12000 and dx = 390: 54 + 12000 − 11993.66 ≈ 60.34,
            ' written as 60.
            ini &= "Point" & n & "= " & (top.X + dxs(n - 1)) & "/" & CInt(top.Y + radius - Math.Sqrt(radius ^ 2 - dxs(n - 1) ^ 2)) & vbCrLf
        Next
        Return ini
    End Function

    ''' <summary>
    ''' A 700 x 420 window gives a 676 x 188 picture, whose centre is (338, 94). HScrollBar4 = 20
    ''' and HScrollBar3 = −30 move the track top to (358, 64).
    ''' </summary>
    <Fact>
    Sub Job1_StartRestoresIni()
        Dim f = Open(Saved)
        Assert.Equal(New Size(700, 420), f.Size)
        Assert.Equal(New Size(676, 188), f.pic1.Size)
        Assert.Equal({1500, -6000, -30, 20}, {Ctl(Of HScrollBar)(f, "HScrollBar1").Value, Ctl(Of HScrollBar)(f, "HScrollBar2").Value,
                                              Ctl(Of HScrollBar)(f, "HScrollBar3").Value, Ctl(Of HScrollBar)(f, "HScrollBar4").Value})
        Assert.Equal(2, f.bahnn)
        Assert.True(White(f, 100, 50) AndAlso White(f, 99, 50) AndAlso White(f, 100, 51) AndAlso White(f, 200, 40))
        Assert.True(White(f, 338 + 20, 94 - 30), "track top")
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The three cases are: no file at all, a last line without CrLf, and a file holding a single
    ''' entry with no CrLf.
    ''' </summary>
    <Fact>
    Sub IniRules_NoFileAndLastLineWithoutCrLf()
        Dim f = Open(Nothing)
        Assert.Equal(1000, Ctl(Of HScrollBar)(f, "HScrollBar1").Value)
        Assert.Equal(0, f.bahnn)
        f.Dispose()
        f = Open("Slider2=-6000" & vbCrLf & "Point1= 100/50" & vbCrLf & "Point2= 300/60")
        Assert.Equal(-6000, Ctl(Of HScrollBar)(f, "HScrollBar2").Value)
        Assert.Equal({2, 300, 60}, {f.bahnn, f.bahnx(2), f.bahny(2)})
        f.Dispose()
        f = Open("Slider1=1500")
        Assert.Equal(1500, Ctl(Of HScrollBar)(f, "HScrollBar1").Value)
        f.Dispose()
    End Sub

    ' The ids of the windows that the window manager lists.
    Private Shared Function Windows() As String()
        Dim wmctrl = Process.Start(New ProcessStartInfo("wmctrl", "-l") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return wmctrl.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(line) line.Split(" "c)(0)).ToArray()
    End Function

    ''' <summary>
    ''' Runs the built program under mono as its own process, next to a window manager, and closes
    ''' its window through wmctrl, so the form goes through a real close.
    ''' </summary>
    <Fact>
    Sub Job2_CloseWritesIni()
        Dim dir = NewFolder(Saved)
        Dim wm = Process.Start("matchbox-window-manager")
        Threading.Thread.Sleep(1000)
        Dim before = Windows()
        Dim app = Process.Start(New ProcessStartInfo("mono", """" & GetType(Form1).Assembly.Location & """") With {.WorkingDirectory = dir, .UseShellExecute = False})
        Try
            Dim id = ""
            ' Waits up to 60 × 500 ms for a window that was not listed before the program started.
            For n = 1 To 60
                id = Windows().Except(before).FirstOrDefault()
                If id IsNot Nothing Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Process.Start("wmctrl", "-i -c " & id).WaitForExit()
            Assert.True(app.WaitForExit(30000), "the program ends")
        Finally
            If Not app.HasExited Then app.Kill()
            wm.Kill()
        End Try
        Dim ini = File.ReadAllText(Path.Combine(dir, "SWMT.ini"))
        ' Only the WindowWidth key is checked, not its value. Every other entry must come back
        ' exactly as saved.
        For Each entry In {"WindowWidth=", "Slider1=1500" & vbCrLf, "Slider2=-6000" & vbCrLf, "Slider3=20" & vbCrLf, "Slider4=-30" & vbCrLf,
                           "Point1= 100/50" & vbCrLf, "Point2= 200/40" & vbCrLf}
            Assert.Contains(entry, ini)
        Next
    End Sub

    ''' <summary>
    ''' A click at (100, 50) is stored as (101, 52) and painted there, with its right and lower
    ''' neighbours also white.
    ''' </summary>
    <Fact>
    Sub Job3_ClickMarksPoint()
        Dim f = Open(Nothing)
        ClickPicture(f, 100, 50)
        Assert.Equal({1, 101, 52}, {f.bahnn, f.bahnx(1), f.bahny(1)})
        Assert.True(White(f, 101, 52) AndAlso White(f, 102, 52) AndAlso White(f, 101, 53))
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Without sliders the track top sits at the picture centre (338, 94). ShiftX 100 and ShiftY
    ''' −30 move it to (438, 64) and clear the old spot.
    ''' </summary>
    <Fact>
    Sub Job4_BarsMoveTrack()
        Dim f = Open("WindowWidth=700" & vbCrLf & "WindowHeight=420" & vbCrLf)
        Assert.True(White(f, 338, 94))
        Scroll(f, "HScrollBar2", -6000)
        Scroll(f, "HScrollBar4", 100)
        Scroll(f, "HScrollBar3", -30)
        Assert.Equal({-6000, 100, -30}, {f.Curve, f.ShiftX, f.ShiftY})
        Assert.True(White(f, 438, 64), "new top")
        Assert.False(White(f, 338, 94), "old top")
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Button3 zeroes the three track bars but not HScrollBar1. The track returns to the centre,
    ''' and the shifted top at (358, 64) is no longer drawn.
    ''' </summary>
    <Fact>
    Sub Job5_ResetZeroesTrackBars()
        Dim f = Open(Saved)
        Ctl(Of Button)(f, "Button3").PerformClick()
        Assert.Equal({0, 0, 0}, {Ctl(Of HScrollBar)(f, "HScrollBar2").Value, Ctl(Of HScrollBar)(f, "HScrollBar3").Value, Ctl(Of HScrollBar)(f, "HScrollBar4").Value})
        Assert.True(White(f, 338, 94))
        Assert.False(White(f, 358, 64))
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The 876 x 188 picture has its centre at (438, 94). The circle's top at (468, 54) therefore
    ''' lies 30 px right of and 40 px above it, which matches the expected HScrollBar3 of −40 and
    ''' the HScrollBar4 range around 30.
    ''' </summary>
    <Fact>
    Sub Job6_AutoFitsPoints()
        ' Seven points on a circle of radius 12000 whose top is (468, 54), in an 876 x 188 picture.
        Dim f = Open(Circle(900, 420, 0, 12000, New Point(468, 54), -390, -260, -130, 0, 130, 260, 390))
        Assert.True(Auto(f, 60))
        Assert.Equal(-40, Ctl(Of HScrollBar)(f, "HScrollBar3").Value)
        Assert.InRange(Ctl(Of HScrollBar)(f, "HScrollBar2").Value, -6800, -4000)
        Assert.InRange(Ctl(Of HScrollBar)(f, "HScrollBar4").Value, -60, 60)
        f.Dispose()
        ' No points: nothing to fit.
        f = Open(Nothing)
        Assert.True(Auto(f, 20))
        f.Dispose()
        ' The highest point's neighbours 4 px apart in x.
        f = Open("Point1= 300/60" & vbCrLf & "Point2= 302/54" & vbCrLf & "Point3= 304/60" & vbCrLf)
        Assert.True(Auto(f, 20))
        f.Dispose()
        ' A tight circle in a 68 px high picture: the search step shrinks to nothing.
        Dim still As Boolean
        ' A 300 px high window leaves a 68 px picture (300 − 232).
        f = Open(Circle(900, 300, 0, 2500, New Point(468, 3), -390, -260, -130, 0, 130, 260, 390))
        Auto(f, 15, still)
        Assert.False(still)
        f.Dispose()
        ' A flat track fits best beyond the Durchmesser bar, which then stops at its end.
        f = Open(Circle(900, 420, 5000, 30000, New Point(468, 54), -390, -260, -130, 0, 130, 260, 390))
        Assert.True(Auto(f, 60))
        Assert.Equal(18000, Ctl(Of HScrollBar)(f, "HScrollBar2").Value)
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Button5 empties the point list and erases a previously painted point.
    ''' </summary>
    <Fact>
    Sub Job7_DeletePoints()
        Dim f = Open(Saved)
        Ctl(Of Button)(f, "Button5").PerformClick()
        Assert.Equal(0, f.bahnn)
        Assert.False(White(f, 100, 50))
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The link works both ways: scrolling writes the value into TextBox1, and typing a number into
    ''' TextBox1 sets the bar.
    ''' </summary>
    <Fact>
    Sub Job8_KorrekturBarAndBox()
        Dim f = Open(Nothing)
        Scroll(f, "HScrollBar1", 700)
        Assert.Equal("700", Ctl(Of TextBox)(f, "TextBox1").Text)
        Ctl(Of TextBox)(f, "TextBox1").Text = "1500"
        Assert.Equal(1500, Ctl(Of HScrollBar)(f, "HScrollBar1").Value)
        f.Dispose()
    End Sub

    <Fact>
    Sub KorrekturBox_IgnoresOtherText()
        Dim f = Open(Nothing)
        ' None of these four texts moves the bar from its default of 1000.
        For Each typed In {"abc", "", "0", "2001"}
            Ctl(Of TextBox)(f, "TextBox1").Text = typed
            Assert.Equal(1000, Ctl(Of HScrollBar)(f, "HScrollBar1").Value)
        Next
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Ticks are 500 ms apart, so x0 to x1 and x2 to x3 each span one second. At 2000 the star
    ''' moves 1 to 10 px in that time, and at 1 it moves at most 0.1 px. Restoring 2000 lets the end
    ''' click finish the run.
    ''' </summary>
    <Fact>
    Sub Job9_StartDriftsAtKorrekturSpeed()
        Dim f = Open("Slider1=2000" & vbCrLf)
        Dim x0, x1, x2, x3 As Double
        Assert.True(Drift(f, Sub() x0 = f.x, Nothing, Sub() x1 = f.x, Sub() Scroll(f, "HScrollBar1", 1), Sub() x2 = f.x, Nothing, Sub() x3 = f.x,
                             Sub() Scroll(f, "HScrollBar1", 2000)))
        Assert.InRange(x1 - x0, 1.0, 10.0)
        Assert.InRange(x3 - x2, 0, 0.1)
        Assert.True(f.x >= f.pic1.Width - 3)
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Button2 pauses the drift and shows "Weiter". A second click resumes it and shows "Stop"
    ''' again, after which x advances more than 1 px over 1.5 s.
    ''' </summary>
    <Fact>
    Sub Job10_StopAndResume()
        Dim f = Open("Slider1=2000" & vbCrLf)
        Dim button2 = Ctl(Of Button)(f, "Button2")
        Dim x0, x1, x2 As Double
        Dim paused As String = ""
        Assert.True(Drift(f, Sub()
                                 button2.PerformClick()
                                 paused = button2.Text
                                 x0 = f.x
                             End Sub, Nothing, Sub()
                                                   x1 = f.x
                                                   button2.PerformClick()
                                               End Sub, Nothing, Nothing, Sub() x2 = f.x))
        Assert.Equal("Weiter", paused)
        Assert.Equal("Stop", button2.Text)
        Assert.Equal(x0, x1)
        Assert.True(x2 > x1 + 1)
        f.Dispose()
    End Sub

    ''' <summary>
    ''' A click at (400, 10) during the drift sets x to about 400. Label6 shows Int(1000·(before −
    ''' xw)/(400 − xw)). For example, xw = 300 and before = 350 give "Empfehlung: 500".
    ''' </summary>
    <Fact>
    Sub Job11_ClickCorrectsStar()
        Dim f = Open(Nothing)
        Dim before, xw As Integer
        Dim after As Double
        Dim shown As String = ""
        Assert.True(Drift(f, Nothing, Sub()
                                          before = CInt(f.x)
                                          xw = CInt(Math.Sin(f.startwinkel) * 18000 + f.pic1.Width / 2)
                                          ClickPicture(f, 400, 10)
                                          shown = Ctl(Of Label)(f, "Label6").Text
                                      End Sub, Sub() after = f.x))
        Assert.InRange(after, 399, 401)
        Assert.Equal("Empfehlung: " & Int(1000 * (before - xw) / (400 - xw)), shown)
        f.Dispose()
    End Sub

    ''' <summary>
    ''' After a drift has ended, a picture click again stores a point with the same +1/+2 offset.
    ''' </summary>
    <Fact>
    Sub DriftEnded_ClickMarksPoint()
        Dim f = Open(Nothing)
        Assert.True(Drift(f))
        ClickPicture(f, 100, 50)
        Assert.Equal({1, 101, 52}, {f.bahnn, f.bahnx(1), f.bahny(1)})
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Width and height shrink by 24 and 232 for the picture. Button1 sits 12 px below it, and
    ''' windowwidth and windowheight follow the form's size.
    ''' </summary>
    <Fact>
    Sub Job12_ResizeMovesControls()
        Dim f = Open(Nothing)
        f.Size = New Size(700, 420)
        Assert.Equal(New Size(676, 188), f.pic1.Size)
        Dim picture = Ctl(Of PictureBox)(f, "PictureBox1")
        Assert.Equal(picture.Bottom + 12, Ctl(Of Button)(f, "Button1").Top)
        Assert.Equal(New Size(700, 420), New Size(f.windowwidth, f.windowheight))
        ' A point that the smaller picture no longer holds stays, undrawn.
        ClickPicture(f, 600, 150)
        ' The point at (600, 150) lies outside the 556 x 68 picture. The redraw triggered by the
        ' scroll must leave it in the list.
        f.Size = New Size(580, 300)
        Scroll(f, "HScrollBar2", -6000)
        Assert.Equal(1, f.bahnn)
        f.Dispose()
    End Sub

    ''' <summary>
    ''' A smaller size request comes back as 580 x 300, and the picture keeps the same 24 and 232 px
    ''' margins.
    ''' </summary>
    <Fact>
    Sub Resize_KeepsFloor()
        Dim f = Open(Nothing)
        f.Size = New Size(400, 200)
        Assert.Equal(New Size(580, 300), f.Size)
        Assert.Equal(New Size(556, 68), f.pic1.Size)
        f.Dispose()
    End Sub
End Class
