' Fits a large circle to points clicked on a black picture, then moves an antialiased dot along
' the visible arc of that circle in real time. The circle's radius is 18000 plus the curve slider,
' and its top sits at the picture centre moved by the two shift sliders. draw_bahn draws the
' circle with the stored points, and in calibrate mode it searches Curve and ShiftX for the
' smallest mean vertical gap. pixelrun finds the visible angle range, then steps the angle by
' elapsed milliseconds times the speed slider, calling draw_pixel and DoEvents on each step so
' clicks, pausing and slider moves take effect during the run. Settings and points are read from
' SWMT.ini in Form1_Load and written back on closing, and both sides map Slider3 and Slider4 to
' the scroll bars in the same crossed order.
Option Strict On

Imports System.IO
Imports System.Text

Public Class Form1
    ''' <summary>
    ''' Drawing surface shown in PictureBox1 and its Graphics. init disposes both and creates a new
    ''' pair sized to the picture box on every resize, so any other reference to the old pair
    ''' becomes invalid.
    ''' </summary>
    Public pic1 As Bitmap
    Public gr1 As Graphics
    Public mx, my As Integer
    Public timecounter As Integer
    Public pixelcounter As Integer
    ''' <summary>
    ''' Stored points use indices 1 to bahnn and index 0 is never written, so these arrays of 101
    ''' elements hold at most 100 points.
    ''' </summary>
    Public bahnx(100) As Integer
    Public bahny(100) As Integer
    Public bahnn As Integer
    ''' <summary>
    ''' x and y hold the dot's position in bitmap pixels with fractions, which draw_pixel turns into
    ''' antialiasing weights. schrittweite is the angle change per millisecond at speed 1000. It is
    ''' negative, so the angle falls and the dot moves to the right.
    ''' </summary>
    Public x, y, schrittweite, gamma, gammastrecke As Double
    ''' <summary>
    ''' startwinkel is the largest visible angle, at the left end of the arc. endwinkel is the
    ''' smallest, at the right end. winkel is the dot's current angle.
    ''' </summary>
    Public startwinkel, endwinkel, winkel As Double
    Public bahnwinkel(100) As Double
    ''' <summary>
    ''' pixelrunning is true while pixelrun's loop runs, and it makes a click move the dot.
    ''' initializing keeps Resize and init idle while Form1_Load sets the size. calibrating stops
    ''' HScrollBar2 scrolling from redrawing during a fit.
    ''' </summary>
    Public pixelwait, stilldrawing, pixelrunning, initializing, calibrating As Boolean
    Public pause As Boolean
    Public windowheight As Integer
    Public windowwidth As Integer
    ''' <summary>
    ''' SpeedK, Curve, ShiftX and ShiftY mirror HScrollBar1, 2, 4 and 3. The drawing code mostly
    ''' reads the scroll bars themselves, and calibration uses Curve and ShiftX as its own search
    ''' variables.
    ''' </summary>
    Public SpeedK As Integer
    Public Curve As Integer
    Public ShiftX As Integer
    Public ShiftY As Integer
    ''' <summary>
    ''' Milliseconds that the previous pixelrun step took. It scales the next angle step, is zero
    ''' while paused, and keeps its value between runs.
    ''' </summary>
    Public ticksdiff As Integer
    Public oldticks As Long
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pause = False
        Dim FileContent As String
        Dim Pos1 As Integer
        Dim Posn As Integer
        Dim line As String
        Dim zeil1 As Integer
        ' On a read error GetFileContents returns Nothing. The VB string functions treat that as
        ' empty, so every key search finds nothing and the defaults below apply.
        FileContent = GetFileContents("SWMT.ini")
        ' Each key is found without regard to case by searching the upper-cased text. The value
        ' runs from just after the first = that follows the key up to the next CRLF, or to the end
        ' of the text when no CRLF follows.
        Pos1 = InStr(UCase(FileContent), "WINDOWWIDTH")
        If Pos1 > 0 Then
            Posn = InStr(Pos1, FileContent, "=")
            Pos1 = InStr(Posn, FileContent, vbCrLf)
            If Pos1 = 0 Then
                Pos1 = Len(FileContent)
            End If
            ' Example: for "WindowWidth=800" plus CRLF at the start, Posn is 12 and the CR is at
            ' 16, so Mid takes 4 characters from position 13.
            windowwidth = CInt(Mid(FileContent, (Posn + 1), (Pos1 - Posn)))
        End If
        Pos1 = InStr(UCase(FileContent), "WINDOWHEIGHT")
        If Pos1 > 0 Then
            Posn = InStr(Pos1, FileContent, "=")
            Pos1 = InStr(Posn, FileContent, vbCrLf)
            If Pos1 = 0 Then
                Pos1 = Len(FileContent)
            End If
            windowheight = CInt(Mid(FileContent, (Posn + 1), (Pos1 - Posn)))
        End If
        ' Slider3 feeds ShiftX and Slider4 feeds ShiftY, matching the order in which Form1_Closing
        ' writes HScrollBar4 and HScrollBar3.
        Pos1 = InStr(UCase(FileContent), "SLIDER1")
        If Pos1 > 0 Then
            Posn = InStr(Pos1, FileContent, "=")
            Pos1 = InStr(Posn, FileContent, vbCrLf)
            If Pos1 = 0 Then
                Pos1 = Len(FileContent)
            End If
            SpeedK = CInt(Mid(FileContent, (Posn + 1), (Pos1 - Posn)))
        End If
        Pos1 = InStr(UCase(FileContent), "SLIDER2")
        If Pos1 > 0 Then
            Posn = InStr(Pos1, FileContent, "=")
            Pos1 = InStr(Posn, FileContent, vbCrLf)
            If Pos1 = 0 Then
                Pos1 = Len(FileContent)
            End If
            Curve = CInt(Mid(FileContent, (Posn + 1), (Pos1 - Posn)))
        End If
        Pos1 = InStr(UCase(FileContent), "SLIDER3")
        If Pos1 > 0 Then
            Posn = InStr(Pos1, FileContent, "=")
            Pos1 = InStr(Posn, FileContent, vbCrLf)
            If Pos1 = 0 Then
                Pos1 = Len(FileContent)
            End If
            ShiftX = CInt(Mid(FileContent, (Posn + 1), (Pos1 - Posn)))
        End If
        Pos1 = InStr(UCase(FileContent), "SLIDER4")
        If Pos1 > 0 Then
            Posn = InStr(Pos1, FileContent, "=")
            Pos1 = InStr(Posn, FileContent, vbCrLf)
            If Pos1 = 0 Then
                Pos1 = Len(FileContent)
            End If
            ShiftY = CInt(Mid(FileContent, (Posn + 1), (Pos1 - Posn)))
        End If
        ' Points are read as Point1, Point2 and so on until a number is missing, so the sequence
        ' must be unbroken. A search for POINT1 also matches POINT10, but the first hit is Point1
        ' because Form1_Closing writes the points in order.
        zeil1 = 1
        Pos1 = InStr(UCase(FileContent), ("POINT" & zeil1))
        While Pos1 > 0
            Posn = InStr(Pos1, FileContent, "=")
            Pos1 = InStr(Posn, FileContent, vbCrLf)
            If Pos1 = 0 Then
                Pos1 = Len(FileContent)
            End If
            line = Mid(FileContent, (Posn + 1), (Pos1 - Posn))
            bahnn = zeil1
            ' A value has the form x/y, and the text on each side of the slash is converted
            ' separately.
            Pos1 = InStr(line, "/")
            bahnx(zeil1) = CInt(Mid(line, 1, (Pos1 - 1)))
            bahny(zeil1) = CInt(Mid(line, Pos1 + 1))
            zeil1 = zeil1 + 1
            Pos1 = InStr(UCase(FileContent), ("POINT" & zeil1))
        End While

        ' Same minimum of 580 x 300 that Form1_Resize enforces. With init's margins this leaves a
        ' picture of at least 556 x 68.
        If windowwidth < 580 Then
            windowwidth = 580
        End If
        If windowheight < 300 Then
            windowheight = 300
        End If
        ' initializing makes the Resize events raised by the next two assignments skip init. init
        ' is then called once, explicitly, below.
        initializing = True
        Me.Width = windowwidth
        Me.Height = windowheight
        ' If the form could not reach the saved width, the picture is smaller than when the points
        ' were stored, so their pixel positions no longer fit and they are dropped after the
        ' message.
        If Me.Width < windowwidth Then
            MsgBox("Fenster kann nicht in ursprünglicher Größe dargestellt werden. " + _
                   "Vermutlich läuft das Programm auf einem anderen Rechner. " + _
                   "Die gespeicherten Punkte werden deshalb ignoriert")
            bahnn = 0
        End If
        ' A missing or zero Slider1 value becomes 1000, the speed at which pixelrun advances the
        ' angle by exactly schrittweite per elapsed millisecond.
        If SpeedK = 0 Then
            SpeedK = 1000
        End If
        ' Assigning Value does not raise Scroll, so these lines cause no redraw. draw_bahn(False)
        ' below draws once init has created the bitmap.
        HScrollBar1.Value = SpeedK
        HScrollBar2.Value = Curve
        HScrollBar3.Value = ShiftY
        HScrollBar4.Value = ShiftX
        initializing = False
        init()
        draw_bahn(False)
    End Sub
    ''' <summary>
    ''' Sizes the picture box to the form minus fixed margins, replaces the bitmap with a black one
    ''' of that size, and moves the controls below the picture to follow its bottom edge. It does
    ''' nothing while initializing is set, because the bitmap size depends on the final form size.
    ''' Anything drawn before is lost.
    ''' </summary>
    Sub init()
        Dim picwidth, picheight As Integer
        If initializing = False Then
            picwidth = Me.Width - 24
            picheight = Me.Height - 232
            PictureBox1.Width = picwidth
            PictureBox1.Height = picheight
            y = picheight / 2
            ' On the first call pic1 is Nothing and there is nothing to dispose.
            If pic1 IsNot Nothing Then
                gr1.Dispose()
                pic1.Dispose()
            End If
            pic1 = New Bitmap(picwidth, picheight)
            gr1 = Graphics.FromImage(pic1)
            gr1.FillRectangle(New SolidBrush(Color.Black), 0, 0, picwidth, picheight)
            Button1.Top = PictureBox1.Top + PictureBox1.Height + 12
            Button2.Top = PictureBox1.Top + PictureBox1.Height + 12
            Button5.Top = PictureBox1.Top + PictureBox1.Height + 44
            Label3.Top = PictureBox1.Top + PictureBox1.Height + 52
            Label6.Top = PictureBox1.Top + PictureBox1.Height + 76
            Label7.Top = PictureBox1.Top + PictureBox1.Height + 100
            GroupBox1.Top = PictureBox1.Top + PictureBox1.Height + 4
            GroupBox2.Top = PictureBox1.Top + PictureBox1.Height + 76
            TextBox1.Text = CStr(HScrollBar1.Value)
            ' The new bitmap only appears once it is assigned here. Other methods draw into pic1
            ' through gr1 or SetPixel.
            PictureBox1.Image = pic1
        End If
    End Sub

    ''' <summary>
    ''' Enforces the minimum size and records the current size, which Form1_Closing saves.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If initializing = False Then
            If Me.Width < 580 Then
                Me.Width = 580
            End If
            If Me.Height < 300 Then
                Me.Height = 300
            End If
            windowwidth = Me.Width
            windowheight = Me.Height
            init()
        End If
    End Sub
    ''' <summary>
    ''' Runs the dot across the visible arc in two phases: a scan of the whole circle to find which
    ''' angles land inside the picture, then a loop that advances the angle by real elapsed time. It
    ''' returns only when the dot passes endwinkel or pixelrunning is cleared. Meanwhile DoEvents
    ''' lets the click, pause and slider handlers run, and they act on the same fields.
    ''' </summary>
    Private Sub pixelrun()
        PictureBox1.Focus()
        pixelrunning = True
        timecounter = 0
        pixelcounter = 0
        gr1.FillRectangle(New SolidBrush(Color.Black), 0, 0, pic1.Width, pic1.Height)

        ' These Asin estimates are overwritten by the scan below whenever any sample lands inside
        ' the picture.
        startwinkel = Math.Asin(((pic1.Width - 1 - HScrollBar4.Value - pic1.Width / 2) / (18000 + HScrollBar2.Value))) + Math.PI
        endwinkel = Math.Asin(((1 - HScrollBar4.Value - pic1.Width / 2) / (18000 + HScrollBar2.Value))) + Math.PI
        endwinkel = 0
        winkel = 0
        ' Scans the full turn from 0 in fixed steps. endwinkel takes the first angle that lands
        ' inside and startwinkel the last, so together they bracket the visible arc.
        Do
            x = Math.Sin(winkel) * (18000 + HScrollBar2.Value) + pic1.Width / 2 + HScrollBar4.Value
            y = Math.Cos(winkel) * (18000 + HScrollBar2.Value) + (18000 + HScrollBar2.Value) + pic1.Height / 2 + HScrollBar3.Value
            If x > 0 And x < pic1.Width - 1 And y > 0 And y < pic1.Height - 1 Then
                If endwinkel = 0 Then
                    endwinkel = winkel
                End If
                startwinkel = winkel
            End If
            winkel = winkel + 0.00012271846303085129
        Loop While winkel <= (2 * Math.PI)
        schrittweite = -0.000000072921235169903751
        winkel = startwinkel
        Do While winkel > (endwinkel) And pixelrunning
            oldticks = Environment.TickCount()
            ' Step = schrittweite x milliseconds of the previous step x speed / 1000. Example: 20
            ' ms at speed 2000 gives 40 times schrittweite. On the first step ticksdiff still
            ' holds its value from the previous run, or 0 before any run.
            winkel = winkel + schrittweite * ticksdiff * HScrollBar1.Value / 1000
            x = Math.Sin(winkel) * (18000 + HScrollBar2.Value) + pic1.Width / 2 + HScrollBar4.Value
            y = Math.Cos(winkel) * (18000 + HScrollBar2.Value) + (18000 + HScrollBar2.Value) + pic1.Height / 2 + HScrollBar3.Value
            draw_pixel()
            ' A click in PictureBox1 handled here can rewrite winkel and x before the next step.
            Application.DoEvents()
            ' Measured after drawing and DoEvents, so it covers the whole step, rendering
            ' included.
            ticksdiff = CInt(Environment.TickCount() - oldticks)
            ' Pause keeps the loop and DoEvents running but zeroes the step, so the dot stays
            ' still until Button2 resumes it.
            If pause Then
                ticksdiff = 0
            End If
        Loop
        pixelrunning = False
    End Sub

    ''' <summary>
    ''' While the drift runs, a click gives the position the star should have. The star jumps to
    ''' that x and a speed is suggested. Otherwise the click adds a track point, up to 100.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim samp As Double
        Dim xw, xalt, yalt, trackx As Integer
        If pixelrunning = True Then
            ' Blanks a 4x4 block at the dot's old integer position.
            xalt = CInt(Int(x))
            yalt = CInt(Int(y))
            gr1.FillRectangle(New SolidBrush(Color.Black), xalt, yalt, 4, 4)
            ' xalt keeps the rounded x where the dot actually was, for the speed suggestion below.
            xalt = CInt(x)
            x = e.X
            samp = startwinkel
            trackx = 0
            ' Finds the angle whose x matches the click. Coarse steps of ten schrittweite from
            ' startwinkel move right until trackx reaches the click, then single steps move back
            ' left until trackx is at or left of it. The run continues from that angle.
            While trackx < x
                samp = samp + schrittweite * 10
                trackx = CInt(Math.Sin(samp) * (18000 + HScrollBar2.Value) + pic1.Width / 2 + HScrollBar4.Value)
            End While
            While trackx > x
                samp = samp - schrittweite
                trackx = CInt(Math.Sin(samp) * (18000 + HScrollBar2.Value) + pic1.Width / 2 + HScrollBar4.Value)
            End While
            winkel = samp
            ' xw is the x at startwinkel, the left end of the arc where the dot began.
            xw = CInt(Math.Sin(startwinkel) * (18000 + HScrollBar2.Value) + pic1.Width / 2 + HScrollBar4.Value)
            ' Suggested speed = current speed x distance travelled / distance to the click, both
            ' measured from xw. Example: speed 1000, xw 0, dot at 300 and click at 250 give 1200.
            Label6.Text = "Empfehlung: " & Int((HScrollBar1.Value * (xalt - xw)) / (x - xw))
        ElseIf bahnn < 100 Then
            bahnn = bahnn + 1
            ' Points are stored one pixel right of and two pixels below the click, and they are
            ' drawn and compared at these stored coordinates.
            bahnx(bahnn) = e.X + 1
            bahny(bahnn) = e.Y + 2
            draw_bahn(False)
        End If
    End Sub
    ''' <summary>
    ''' Draws the dot as a 4x4 block whose grey levels show its position below one pixel. Column and
    ''' row weights come from the fractional parts of x and y, and each pixel gets 350 times its
    ''' column weight times its row weight, capped at 255.
    ''' </summary>
    Private Sub draw_pixel()
        Dim xst As Double
        Dim xss As Integer
        Dim pf(3) As Double
        Dim pff(3) As Double
        Dim column As Integer
        Dim row As Integer
        stilldrawing = True
        xss = CInt(Int(x))
        xst = x - xss
        Dim yss As Integer = CInt(Int(y))
        Dim yst As Double = y - yss
        ' For fraction f the four weights shift one column as f goes from 0 to 1. Example: f = 0
        ' gives 0.498, 0.996, 0.498, 0, and f = 0.5 gives 0.249, 0.747, 0.747, 0.249.
        pf(1) = 127 + 127 * (1 - xst)
        pf(2) = 127 + 127 * xst
        pf(3) = 127 * xst
        pf(0) = pf(1) - 127
        pf(0) = pf(0) / 255
        pf(1) = pf(1) / 255
        pf(2) = pf(2) / 255
        pf(3) = pf(3) / 255
        pff(1) = 127 + 127 * (1 - yst)
        pff(2) = 127 + 127 * yst
        pff(3) = 127 * yst
        pff(0) = pff(1) - 127
        pff(0) = pff(0) / 255
        pff(1) = pff(1) / 255
        pff(2) = pff(2) / 255
        pff(3) = pff(3) / 255
        ' Clears 7x7 pixels from xss-2 to xss+4, which wipes a previous block that started up to 2
        ' pixels left of or above this one.
        gr1.FillRectangle(New SolidBrush(Color.Black), xss - 2, yss - 2, 7, 7)
        For column = 0 To 3
            For row = 0 To 3
                ' Example with f = 0 in both directions: the centre pixel gets 350 x 0.996 x
                ' 0.996, about 347, capped to 255. Its side neighbours get about 174 and the
                ' corners about 87.
                Dim brightness As Integer = CInt(350 * pf(column) * pff(row))
                If brightness > 255 Then
                    brightness = 255
                End If
                ' Pixels outside the bitmap are skipped, and so are row 0 and column 0, because
                ' the test is > 0.
                If xss + column > 0 And xss + column < pic1.Width And yss + row > 0 And yss + row < pic1.Height Then
                    pic1.SetPixel(xss + column, yss + row, Color.FromArgb(brightness, brightness, brightness))
                End If
            Next
        Next
        ' Refresh repaints at once, so each step is shown even while pixelrun's loop holds the UI
        ' thread.
        PictureBox1.Refresh()
        pixelcounter = pixelcounter + 1
        pixelwait = False
        stilldrawing = False
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Button2.Text = "Stop"
        ' Does not return until the dot reaches the end of the arc.
        pixelrun()
    End Sub
    ''' <summary>
    ''' Draws the stored points as 5-pixel crosses and the circle set by the scroll bars. With
    ''' calibrate True it first fits the circle: ShiftY puts the circle's top on the highest point,
    ''' then a nested search over ShiftX near that point and a falling Curve keeps the pair with the
    ''' smallest mean vertical gap. That pair goes to the sliders before the final drawing, and each
    ''' try is redrawn with DoEvents.
    ''' </summary>
    Private Sub draw_bahn(ByVal calibrate As Boolean)
        Dim loopdev As Integer
        Dim maxyvalue As Integer = 0
        Dim minyvalue As Integer = 1000
        Dim startcurve As Integer
        Dim bestcurve, bestshiftx As Integer
        Dim maxy, miny As Integer
        Dim zeil1 As Integer
        Dim an As Double
        Dim mindev As Integer
        Dim aktdev As Integer
        Dim overshoot As Integer
        Dim itterstep As Integer
        Dim trackx, tracky As Integer
        Dim xw, yw, xw2, yw2 As Integer
        Select Case calibrate
            Case True
                Button5.Visible = False
                calibrating = True
                gr1.FillRectangle(New SolidBrush(Color.Black), 0, 0, pic1.Width, pic1.Height)
                minyvalue = 10000
                maxyvalue = 0
                For zeil1 = 1 To bahnn
                    ' The bounds check keeps all four arms of a cross inside the bitmap.
                    If bahnx(zeil1) > 0 And bahnx(zeil1) < pic1.Width - 1 And bahny(zeil1) > 0 And bahny(zeil1) < pic1.Height - 1 Then
                        pic1.SetPixel(bahnx(zeil1), bahny(zeil1), Color.White)
                        pic1.SetPixel(bahnx(zeil1) + 1, bahny(zeil1), Color.White)
                        pic1.SetPixel(bahnx(zeil1) - 1, bahny(zeil1), Color.White)
                        pic1.SetPixel(bahnx(zeil1), bahny(zeil1) + 1, Color.White)
                        pic1.SetPixel(bahnx(zeil1), bahny(zeil1) - 1, Color.White)
                    End If
                    ' miny ends up as the index of the point with the smallest y, which is highest
                    ' on screen, and maxy as the index of the lowest point.
                    If bahny(zeil1) < minyvalue Then
                        minyvalue = bahny(zeil1)
                        miny = zeil1
                    End If
                    If bahny(zeil1) > maxyvalue Then
                        maxyvalue = bahny(zeil1)
                        maxy = zeil1
                    End If
                Next
                ' The circle's top sits at (W/2 + ShiftX, H/2 + ShiftY), so these lines put it
                ' exactly on the highest point. Example: H = 200 and a highest point at y 60 give
                ' ShiftY = -40.
                HScrollBar3.Value = CInt(minyvalue - pic1.Height / 2)
                HScrollBar4.Value = CInt(bahnx(miny) - pic1.Width / 2)
                PictureBox1.Image = pic1
                Application.DoEvents()
                ' The angle range is computed once from the Curve field and stays fixed for the
                ' whole search. The sampling below widens it by π/4 on each side.
                startwinkel = Math.Asin(((pic1.Width - 1 - HScrollBar4.Value - pic1.Width / 2) / (18000 + Curve))) + Math.PI
                endwinkel = Math.Asin(((1 - HScrollBar4.Value - pic1.Width / 2) / (18000 + Curve))) + Math.PI
                schrittweite = -0.000000072921235169903751
                ' startcurve is the upper end of the Curve search. With HScrollBar2 at 0, Curve
                ' runs down from 18000 toward -18000.
                startcurve = HScrollBar2.Value + 18000
                itterstep = 1000
                mindev = 10000
                ' Tries ShiftX from the x of the point before the highest to the x of the one
                ' after it, in tenths of that span but at least 1 px. The highest point must
                ' therefore be neither the first nor the last stored point. The loop variable is
                ' the ShiftX field itself.
                For ShiftX = CInt(bahnx(miny - 1) - pic1.Width / 2) To CInt(bahnx(miny + 1) - pic1.Width / 2) Step Math.Max(1, CInt(Math.Abs(bahnx(miny - 1) - bahnx(miny + 1)) / 10))
                    loopdev = 10000
                    ' Once a try reaches a mean gap of zero, the remaining ShiftX values are
                    ' skipped.
                    If mindev > 0 Then
                        overshoot = 0
                        Curve = startcurve
                        ' Curve falls from startcurve by itterstep. When the track passes more than
                        ' 10 px below the lowest point, the loop ends and the step becomes a
                        ' twentieth of the gap to the last curve that was still 10 px above it, but
                        ' at least 1. itterstep carries over to the next ShiftX.
                        While Curve > (HScrollBar2.Value - 18000) And overshoot = 0
                            Curve = Curve - itterstep
                            gr1.FillRectangle(New SolidBrush(Color.Black), 0, 0, pic1.Width, pic1.Height)
                            For zeil1 = 1 To bahnn
                                If bahnx(zeil1) > 0 And bahnx(zeil1) < pic1.Width - 1 And bahny(zeil1) > 0 And bahny(zeil1) < pic1.Height - 1 Then
                                    pic1.SetPixel(bahnx(zeil1), bahny(zeil1), Color.White)
                                    pic1.SetPixel(bahnx(zeil1) + 1, bahny(zeil1), Color.White)
                                    pic1.SetPixel(bahnx(zeil1) - 1, bahny(zeil1), Color.White)
                                    pic1.SetPixel(bahnx(zeil1), bahny(zeil1) + 1, Color.White)
                                    pic1.SetPixel(bahnx(zeil1), bahny(zeil1) - 1, Color.White)
                                End If
                            Next
                            aktdev = 0
                            ' For each sample inside the picture, every point in exactly the same
                            ' column adds its vertical gap. A point can therefore count several
                            ' times, or not at all when no sample hits its column.
                            For an = startwinkel + Math.PI / 4 To endwinkel - Math.PI / 4 Step -0.000012271846303085129
                                trackx = CInt(Math.Sin(an) * (18000 + Curve) + pic1.Width / 2 + ShiftX)
                                tracky = CInt(Math.Cos(an) * (18000 + Curve) + (18000 + Curve) + pic1.Height / 2 + HScrollBar3.Value)
                                If trackx > 0 And trackx < pic1.Width - 1 And tracky > 0 And tracky < pic1.Height - 1 Then
                                    For zeil1 = 1 To bahnn
                                        If trackx = bahnx(zeil1) Then
                                            aktdev = aktdev + Math.Abs(bahny(zeil1) - tracky)
                                            If zeil1 = maxy And tracky > (bahny(zeil1) + 10) Then
                                                overshoot = 1
                                                itterstep = Math.Max(1, CInt((startcurve - Curve) / 20))
                                            End If
                                            If zeil1 = maxy And tracky < bahny(zeil1) - 10 Then
                                                startcurve = Curve
                                            End If
                                        End If
                                        pic1.SetPixel(trackx, tracky, Color.White)
                                    Next
                                End If
                            Next
                            ' Average deviation per point in pixels. mindev keeps the best over the
                            ' whole search, with bestcurve and bestshiftx holding its Curve and ShiftX.
                            aktdev = CInt(aktdev / bahnn)
                            Label3.Text = "Akt. Abweichung: " & aktdev
                            Label7.Text = "Min. Abweichung: " & mindev
                            If aktdev < mindev Then
                                mindev = aktdev
                                bestcurve = Curve
                                bestshiftx = ShiftX
                            End If
                            If aktdev < loopdev Then
                                loopdev = aktdev
                            End If
                            Label6.Text = "Loop Abweichung: " & loopdev
                            PictureBox1.Image = pic1
                            Application.DoEvents()
                        End While
                    End If
                Next
                ' The fitted Curve is clamped to the slider's maximum, and the Curve field then
                ' takes the slider's value so the two agree.
                HScrollBar2.Value = Math.Min(bestcurve, HScrollBar2.Maximum)
                Curve = HScrollBar2.Value
                HScrollBar4.Value = bestshiftx
                ShiftX = bestshiftx
                Label3.Text = ""
                Label6.Text = ""
                Label7.Text = ""
                Button5.Visible = True
                gr1.FillRectangle(New SolidBrush(Color.Black), 0, 0, pic1.Width, pic1.Height)
                For zeil1 = 1 To bahnn
                    If bahnx(zeil1) > 0 And bahnx(zeil1) < pic1.Width - 1 And bahny(zeil1) > 0 And bahny(zeil1) < pic1.Height - 1 Then
                        pic1.SetPixel(bahnx(zeil1), bahny(zeil1), Color.White)
                        pic1.SetPixel(bahnx(zeil1) + 1, bahny(zeil1), Color.White)
                        pic1.SetPixel(bahnx(zeil1) - 1, bahny(zeil1), Color.White)
                        pic1.SetPixel(bahnx(zeil1), bahny(zeil1) + 1, Color.White)
                        pic1.SetPixel(bahnx(zeil1), bahny(zeil1) - 1, Color.White)
                    End If
                Next
                ' Draws the circle as a chain of short segments, each joining the previous sample
                ' to the current one. Most of the circle lies outside the bitmap, and GDI+ clips
                ' it.
                For an = 0 To 2 * Math.PI Step 0.012271846303085129
                    xw = CInt(Math.Sin(an) * (18000 + HScrollBar2.Value) + pic1.Width / 2 + HScrollBar4.Value)
                    yw = CInt(Math.Cos(an) * (18000 + HScrollBar2.Value) + (18000 + HScrollBar2.Value) + pic1.Height / 2 + HScrollBar3.Value)
                    xw2 = CInt(Math.Sin(an - 0.012271846303085129) * (18000 + HScrollBar2.Value) + pic1.Width / 2 + HScrollBar4.Value)
                    yw2 = CInt(Math.Cos(an - 0.012271846303085129) * (18000 + HScrollBar2.Value) + (18000 + HScrollBar2.Value) + pic1.Height / 2 + HScrollBar3.Value)
                    gr1.DrawLine(New Pen(Color.White, 1), xw2, yw2, xw, yw)
                Next
                calibrating = False
            Case Else
                ' Plain redraw from the current sliders, used at start-up and by the sliders and
                ' buttons. It changes no slider.
                gr1.FillRectangle(New SolidBrush(Color.Black), 0, 0, pic1.Width, pic1.Height)
                For zeil1 = 1 To bahnn
                    If bahnx(zeil1) > 0 And bahnx(zeil1) < pic1.Width - 1 And bahny(zeil1) > 0 And bahny(zeil1) < pic1.Height - 1 Then
                        pic1.SetPixel(bahnx(zeil1), bahny(zeil1), Color.White)
                        pic1.SetPixel(bahnx(zeil1) + 1, bahny(zeil1), Color.White)
                        pic1.SetPixel(bahnx(zeil1) - 1, bahny(zeil1), Color.White)
                        pic1.SetPixel(bahnx(zeil1), bahny(zeil1) + 1, Color.White)
                        pic1.SetPixel(bahnx(zeil1), bahny(zeil1) - 1, Color.White)
                    End If
                Next
                For an = 0 To 2 * Math.PI Step 0.012271846303085129
                    xw = CInt(Math.Sin(an) * (18000 + HScrollBar2.Value) + pic1.Width / 2 + HScrollBar4.Value)
                    yw = CInt(Math.Cos(an) * (18000 + HScrollBar2.Value) + (18000 + HScrollBar2.Value) + pic1.Height / 2 + HScrollBar3.Value)
                    xw2 = CInt(Math.Sin(an - 0.012271846303085129) * (18000 + HScrollBar2.Value) + pic1.Width / 2 + HScrollBar4.Value)
                    yw2 = CInt(Math.Cos(an - 0.012271846303085129) * (18000 + HScrollBar2.Value) + (18000 + HScrollBar2.Value) + pic1.Height / 2 + HScrollBar3.Value)
                    gr1.DrawLine(New Pen(Color.White, 1), xw2, yw2, xw, yw)
                Next
        End Select
        PictureBox1.Image = pic1
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' With no points there is nothing to fit, so Auto only redraws.
        draw_bahn(bahnn > 0)
    End Sub

    ''' <summary>
    ''' Keeps the text box and SpeedK in step with the speed slider. pixelrun reads the slider on
    ''' every step, so a change takes effect during a run.
    ''' </summary>
    Private Sub HScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll

        TextBox1.Text = CStr(HScrollBar1.Value)
        SpeedK = HScrollBar1.Value
    End Sub
    ''' <summary>
    ''' pixelrun checks pause on every step and zeroes the time step while it is set.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If pause = False Then
            pause = True
            Button2.Text = "Weiter"
        Else
            pause = False
            Button2.Text = "Stop"
        End If
    End Sub

    Private Sub HScrollBar2_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar2.Scroll
        Curve = HScrollBar2.Value
        ' During a fit, draw_bahn is already running further up the stack through DoEvents, and a
        ' redraw here would clear its bitmap in the middle of the search.
        If calibrating = False Then
            draw_bahn(False)
        End If
    End Sub

    Private Sub HScrollBar3_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar3.Scroll
        ShiftY = HScrollBar3.Value
        ' pixelrun reads HScrollBar3 on every step, so during a run the dot follows the new
        ' position.
        draw_bahn(False)
    End Sub

    Private Sub HScrollBar4_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar4.Scroll
        ShiftX = HScrollBar4.Value
        ' Same as the vertical shift: the dot's path during a run uses the new value at once.
        draw_bahn(False)
    End Sub

    ''' <summary>
    ''' Writes all settings and points to SWMT.ini, replacing its contents, then stops the
    ''' application with End.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim zeil1 As Integer
        Dim FileContent As String

        FileContent = "WindowWidth=" + CStr(windowwidth) + vbCrLf
        FileContent = FileContent + "WindowHeight=" + CStr(windowheight) + vbCrLf
        FileContent = FileContent + "Slider1=" + CStr(HScrollBar1.Value) + vbCrLf
        FileContent = FileContent + "Slider2=" + CStr(HScrollBar2.Value) + vbCrLf
        FileContent = FileContent + "Slider3=" + CStr(HScrollBar4.Value) + vbCrLf
        FileContent = FileContent + "Slider4=" + CStr(HScrollBar3.Value) + vbCrLf
        For zeil1 = 1 To bahnn
            ' Each point is written as Point<n>= x/y in index order, the form that Form1_Load
            ' reads back.
            FileContent = FileContent + "Point" + CStr(zeil1) + "= " + CStr(bahnx(zeil1)) + "/" + CStr(bahny(zeil1)) + vbCrLf
        Next
        SaveTextToFile(FileContent, "SWMT.ini")
        End
    End Sub
    ''' <summary>
    ''' Reads the whole file with Encoding.Default. On any failure ErrInfo receives the exception
    ''' message and the function returns Nothing, because no Return is reached.
    ''' </summary>
    Public Function GetFileContents(ByVal FullPath As String, _
      Optional ByRef ErrInfo As String = "") As String

        Dim strContents As String
        Dim objReader As StreamReader
        Try
            objReader = New StreamReader(FullPath, Encoding.Default)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch ex As Exception
            ErrInfo = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Overwrites the file (append is False) with Encoding.Default, the same encoding
    ''' GetFileContents reads. It returns True only if writing and closing both succeed.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String, _
      ByVal FullPath As String, Optional ByVal ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Dim objWriter As StreamWriter
        Try
            objWriter = New StreamWriter(FullPath, False, Encoding.Default)
            objWriter.Write(strData)
            objWriter.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Typing a number within the slider's range moves the slider, and other text is ignored.
    ''' Setting Value here does not raise Scroll, so SpeedK keeps its old value, while pixelrun
    ''' reads the slider directly.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If Len(TextBox1.Text) > 0 AndAlso IsNumeric(TextBox1.Text) Then
            If CDbl(TextBox1.Text) >= HScrollBar1.Minimum And CDbl(TextBox1.Text) <= HScrollBar1.Maximum Then
                HScrollBar1.Value = CInt(TextBox1.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigning Value does not raise Scroll, so Curve, ShiftX and ShiftY keep their old values.
    ''' draw_bahn reads the sliders, so the redraw already uses the zeros.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        HScrollBar2.Value = 0
        HScrollBar3.Value = 0
        HScrollBar4.Value = 0
        draw_bahn(False)
    End Sub

    ''' <summary>
    ''' Only the count is reset. New clicks overwrite the arrays from index 1.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        bahnn = 0
        draw_bahn(False)
    End Sub

End Class
