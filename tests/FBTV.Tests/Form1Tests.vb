Imports Microsoft.Win32
Imports Microsoft.WindowsCE.Forms

''' <summary>Form1 started as the program starts it, then used.</summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Disposed after each test, so no form outlives its test.
    ''' </summary>
    Private f As Form1

    Public Sub Dispose() Implements IDisposable.Dispose
        If f IsNot Nothing Then f.Dispose()
    End Sub

    ''' <summary>
    ''' Expected scroll position at start: 3 pixels per minute of the day, less 45, and never below
    ''' 0. At 10:00 that is 3 × 600 − 45 = 1755.
    ''' </summary>
    Private Shared Function NowX() As Integer
        Return Math.Max(0, 3 * (dtol(Now) Mod 1440) - 45)
    End Function

    Private Sub Mouse(ByVal handler As String, ByVal x As Integer, ByVal y As Integer)
        ' Calls a private mouse handler directly, with a left-button event at (x, y), and no real
        ' pointer.
        Run(f, handler, f, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ' The small bitmap on screen shows the large one from (dx, dy).
    Private Sub AssertShows(ByVal small As String, ByVal large As String, ByVal dx As Integer, ByVal dy As Integer)
        ' Checks every third column and every fourth row. The row limit keeps y + dy inside the
        ' large bitmap when less of it remains than the small one is high.
        Dim s As Bitmap = Field(f, small), l As Bitmap = Field(f, large)
        For x As Integer = 0 To s.Width - 1 Step 3
            For y As Integer = 0 To Math.Min(s.Height, l.Height - dy) - 1 Step 4
                Assert.Equal(l.GetPixel(x + dx, y + dy), s.GetPixel(x, y))
            Next
        Next
    End Sub

    <Fact>
    Public Sub StartShowsChannelsTimeBarDateAndCurrentTime()
        Dim before As Integer = NowX()
        f = Started()
        ' nX is set during the start while the clock moves on, so it lies between the values taken
        ' before and after.
        Assert.InRange(CInt(Field(f, "nX")), before, NowX())
        Assert.Equal(datum(Now, True), f.Label1.Text)
        Assert.Equal("FBTV - " & datum(Now, True), f.Text)
        Assert.Equal("Ned 1", f.aZ(1))
        Assert.Same(Field(f, "bz"), f.PictureBox2.Image)
        Assert.Same(Field(f, "bt"), f.PictureBox3.Image)
        AssertShows("bt", "btgroot", Field(f, "nX"), 0)
        ' The splash must be gone once loading has ended.
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(x) TypeOf x Is frmSplash)
    End Sub

    <Fact>
    Public Sub DragThroughTimeIsClampedAndTurnsTheDate()
        f = Started()
        Mouse("PictureBox1_MouseDown", 100, 50)
        Dim nX0 As Integer = Field(f, "nX0")
        ' Moving the pointer right scrolls back toward the start of the day and stops at 0. Moving
        ' it far left stops at 4840.
        Mouse("PictureBox1_MouseMove", 9000, 50)
        Assert.Equal(0, Field(f, "nX"))
        Mouse("PictureBox1_MouseMove", -9000, 50)
        Assert.Equal(4840, Field(f, "nX"))
        ' 4840 lies past midnight at 1440 × 3 = 4320 pixels, so the label shows tomorrow.
        Assert.Equal(datum(Now.AddDays(1), True), f.Label1.Text)
        AssertShows("pbbmp", "buffer", 4840, 0)
        AssertShows("bt", "btgroot", 4840, 0)
        ' nX is nX0 minus the pointer's x, so x = nX0 − 4000 gives 4000. That lies before 4320, so
        ' the label shows today again.
        Mouse("PictureBox1_MouseMove", nX0 - 4000, 50)
        Assert.Equal(4000, Field(f, "nX"))
        Assert.Equal(datum(Now, True), f.Label1.Text)
    End Sub

    <Fact>
    Public Sub DragChannelsMovesColumnAndGridTogether()
        f = Started()
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 ' another test may have saved "L"
        Mouse("PictureBox2_MouseDown", 10, 100)
        Mouse("PictureBox2_MouseMove", 10, 70)
        ' Moving the pointer up 30 pixels scrolls the channel column and the grid down by 30.
        Assert.Equal(30, Field(f, "nY1"))
        AssertShows("zbmp", "bz", 0, 30)
        Mouse("PictureBox2_MouseMove", 10, -500)
        ' A far drag up stops at 306 − 266 = 40, and the grid scrolls by the same 40 pixels as the
        ' column.
        Assert.Equal(306 - 266, Field(f, "nY1"))
        AssertShows("pbbmp", "buffer", Field(f, "nX"), 40)
        Mouse("PictureBox2_MouseMove", 10, 500)
        Assert.Equal(0, Field(f, "nY1"))
    End Sub

    <Fact>
    Public Sub HoldOnAProgrammeOpensItsDetails()
        Dim nu As Integer = dtol(Now)
        ' Three programmes that started 30 minutes ago and run 120 minutes, on channels 1, 2 and
        ' 17.
        WriteDay(Now, Row(1, nu - 30, 120, 1, "Sport"), Row(2, nu - 30, 120, 3, "Journaal"), Row(17, nu - 30, 120, 5, "Dieren"))
        f = Started()
        ' y = zH + 5 = 23 lies in the second row, which holds channel 2's Journaal.
        Mouse("PictureBox1_MouseDown", 45, zH + 5)
        ' The press starts Tdetail, and waiting until it stops lets its tick open Form2.
        Pump(Function() Not f.Tdetail.Enabled)
        Dim details As Form2 = Global.FBTV.My.MyProject.Forms.Form2
        Assert.True(details.Visible)
        ' The end time is S + L, which is nu − 30 + 120 = nu + 90.
        Assert.Equal("Ned 2" & vbCrLf & Format(ltod(nu - 30), "HH:mm") & " - " & Format(ltod(nu + 90), "HH:mm") & vbCrLf & "Journaal", details.Label1.Text)
        details.Close()
        ' The 17 rows fill the 306-pixel grid, so its bottom pixels are the last channel.
        Mouse("PictureBox1_MouseDown", 45, 300)
        Pump(Function() Not f.Tdetail.Enabled)
        details = Global.FBTV.My.MyProject.Forms.Form2
        Assert.True(details.Visible)
        Assert.StartsWith("Animal Pl." & vbCrLf, details.Label1.Text)
        details.Close()
        ' A move of more than 2 pixels is a drag, and opens nothing.
        Mouse("PictureBox1_MouseDown", 45, zH + 5)
        ' 49 − 45 = 4 pixels is more than 2, so Tdetail is stopped.
        Mouse("PictureBox1_MouseMove", 49, zH + 5)
        Assert.False(f.Tdetail.Enabled)
    End Sub

    <Fact>
    Public Sub CornerTapScrollsBackToNow()
        f = Started()
        Mouse("PictureBox1_MouseDown", 100, 50)
        Mouse("PictureBox1_MouseMove", 9000, 50)
        ' A tap at y 5 in the form's top strip: at x 100 it scrolls to the start of the day, and
        ' at x 58 back to now.
        Mouse("Form1_MouseDown", 100, 5)
        Assert.Equal(0, Field(f, "nX"))
        Mouse("Form1_MouseDown", 58, 5)
        ' NowX − 3 allows for a minute turning between the form's scroll and this check.
        Assert.InRange(CInt(Field(f, "nX")), NowX() - 3, NowX())
        AssertShows("bt", "btgroot", Field(f, "nX"), 0)
    End Sub

    <Theory>
    <InlineData("75", "0", 0, 255, 0)>
    <InlineData("45", "0", 255, 255, 0)>
    <InlineData("20", "0", 255, 0, 0)>
    <InlineData(Nothing, Nothing, -1, 0, 0)>
    <InlineData("75", "1", 0, 255, 0)>
    Public Sub BatteryIconShowsLevelAndPower(ByVal percent As String, ByVal ac As String, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
        Environment.SetEnvironmentVariable("FBTV_BATTERY", percent)
        Environment.SetEnvironmentVariable("FBTV_AC", ac)
        f = Started()
        Run(f, "Timer1_Tick", f.Timer1, EventArgs.Empty)
        Run(f, "Timer1_Tick", f.Timer1, EventArgs.Empty)
        Assert.Equal(8, f.ImageList1.Images.Count)
        Assert.Equal(7, f.ToolBarButton7.ImageIndex)
        ' Copies image 7 into a Bitmap so that its pixels can be read.
        Dim icon As New Bitmap(f.ImageList1.Images(7))
        If r < 0 Then
            Assert.Equal(icon.GetPixel(7, 2), icon.GetPixel(7, 14)) ' no bar when the device does not answer
        Else
            Assert.Equal(Color.FromArgb(r, g, b).ToArgb(), icon.GetPixel(7, 14).ToArgb())
        End If
        Assert.Equal(ac = "1", icon.GetPixel(9, 1).R = 255) ' the lightning on external power
    End Sub

    <Fact>
    Public Sub OrientationSwitchIsSavedAndRestored()
        f = Started()
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
        ' From Angle0, ToolBarButton6 turns the screen to Angle270 and saves "L" as Ori under
        ' HKCU\SOFTWARE\FBTV.
        Run(f, "ToolBar1_ButtonClick", f.ToolBar1, New ToolBarButtonClickEventArgs(f.ToolBarButton6))
        Assert.Equal(ScreenOrientation.Angle270, SystemSettings.ScreenOrientation)
        Assert.Equal("L", Registry.CurrentUser.OpenSubKey("SOFTWARE\FBTV").GetValue("Ori"))
        f.Dispose()
        ' The orientation is reset before the next start, which shows that the start reads Ori
        ' back and applies it.
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
        f = Started()
        Assert.Equal(ScreenOrientation.Angle270, SystemSettings.ScreenOrientation)
        Run(f, "ToolBar1_ButtonClick", f.ToolBar1, New ToolBarButtonClickEventArgs(f.ToolBarButton6))
        Assert.Equal(ScreenOrientation.Angle0, SystemSettings.ScreenOrientation)
        Assert.Equal("P", Registry.CurrentUser.OpenSubKey("SOFTWARE\FBTV").GetValue("Ori"))
    End Sub

    <Fact>
    Public Sub AfsluitenSavesOrientationAndEnds()
        f = Started()
        SystemSettings.ScreenOrientation = ScreenOrientation.Angle270
        ' MenuItem3 saves the current orientation, turns the screen back to Angle0 and leaves no
        ' form open.
        Run(f, "MenuItem3_Click", f.MenuItem3, EventArgs.Empty)
        Assert.Equal("L", Registry.CurrentUser.OpenSubKey("SOFTWARE\FBTV").GetValue("Ori"))
        Assert.Equal(ScreenOrientation.Angle0, SystemSettings.ScreenOrientation)
        Assert.Empty(Application.OpenForms)
    End Sub

End Class
