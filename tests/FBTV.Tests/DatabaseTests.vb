Imports System.IO
Imports System.Net

''' <summary>A day from the TV data stand-in to the grid.</summary>
Public Class DatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' Each test that starts a form stores it here, so Dispose releases it even when an assertion
    ''' fails first.
    ''' </summary>
    Private f As Form1

    Public Sub New()
        ' xUnit makes a new instance for each test, so deleting every day file beside FBTV.exe
        ' here makes each test fetch or write its own days.
        For Each old As String In Directory.GetFiles(pad, "*.dat")
            File.Delete(old)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Tests that point the default proxy elsewhere get the TV data server back for the tests
        ' that follow.
        WebRequest.DefaultWebProxy = tvServer
        If f IsNot Nothing Then f.Dispose()
    End Sub

    ''' <summary>
    ''' Path of the file for the day that lies days after today, named as dtos gives it; days = -1
    ''' is yesterday's file.
    ''' </summary>
    Private Shared Function DayFile(ByVal days As Integer) As String
        Return Path.Combine(pad, dtos(Now.AddDays(days)) & ".dat")
    End Function

    Private Sub Click(ByVal button As ToolBarButton)
        ' The handler runs inside Messages, so a message box that the click shows is closed and
        ' cannot block the test.
        Messages(Sub() Run(f, "ToolBar1_ButtonClick", f.ToolBar1, New ToolBarButtonClickEventArgs(button)))
    End Sub

    <Fact>
    Public Sub StartFetchesLoadsAndDrawsTheDay()
        Dim shown As List(Of String) = Nothing
        f = Started(shown)
        Assert.Empty(shown)
        Assert.True(File.Exists(DayFile(0)))
        Dim schedule() As String = File.ReadAllLines(Path.Combine(pad, "schedule.txt"))
        Assert.Equal(schedule.Length, dv.Table.Rows.Count)
        Assert.Equal(GetType(Integer), ds.Tables("p").Columns("S").DataType)
        ' The first line, 1;07:30;150;12;Weerbericht, as a block on row 1 in colour 12.
        Dim p As DataRow = dv.Table.Select("Z = 1 AND S = " & dtol(Now.Date) + 450).Single()
        ' S counts minutes since 1-1-2000, and today's midnight plus 450 is 07:30 (7 × 60 + 30).
        Assert.Equal({150, 12}, {p("L"), p("C")})
        Assert.Equal("Weerbericht", p("T"))
        Dim buffer As Bitmap = Field(f, "buffer")
        ' The buffer has 3 pixels per minute. The block ends at minute 450 + 150 = 600, which is x
        ' 1800, so x 1795 lies just inside it. y = zH - 3 = 15 lies in the first 18-pixel row.
        Assert.Equal(aC(12).ToArgb(), buffer.GetPixel(3 * (450 + 150) - 5, zH - 3).ToArgb())
    End Sub

    <Fact>
    Public Sub NoServerOrBadDataShowsMessagesAndTheGridStillDraws()
        ' Nothing listens on port 1, so the fetch fails and no day file is written.
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", 1)
        Dim shown As List(Of String) = Nothing
        f = Started(shown)
        Assert.Equal({"Error: data kan niet gedownload worden", "Error: Data kan niet geladen worden"}, shown)
        Assert.False(File.Exists(DayFile(0)))
        Assert.Equal(0, dv.Table.Rows.Count)
        ' Even without data, PictureBox1 still shows the grid bitmap pbbmp.
        Assert.Same(Field(f, "pbbmp"), f.PictureBox1.Image)
        Assert.Equal("Ned 1", f.aZ(1))
        ' A connection that breaks off partway leaves no file, so the day is fetched again.
        Dim breaks As New Sockets.TcpListener(IPAddress.Loopback, 0)
        breaks.Start()
        ' Answers one request with a chunked reply that announces and sends 4 bytes. It then
        ' closes without the final chunk, so the download breaks off partway.
        breaks.BeginAcceptTcpClient(Sub(r)
                                        Using client = breaks.EndAcceptTcpClient(r), reader As New StreamReader(client.GetStream())
                                            Do Until String.IsNullOrEmpty(reader.ReadLine())
                                            Loop
                                            Dim part As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Transfer-Encoding: chunked" & vbCrLf & vbCrLf & "4" & vbCrLf & "deel" & vbCrLf)
                                            client.GetStream().Write(part, 0, part.Length)
                                        End Using
                                    End Sub, Nothing)
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(breaks.LocalEndpoint, IPEndPoint).Port)
        ' With False only the download message appears; with True, below, the load messages follow
        ' it.
        Assert.Equal({"Error: data kan niet gedownload worden"}, Messages(Sub() OpenDatabases(Now, False)))
        breaks.Stop()
        Assert.False(File.Exists(DayFile(0)))
        ' A day file that is not gzip makes the load report invalid data and then the load
        ' failure.
        File.WriteAllText(DayFile(0), "geen gzip")
        shown = Messages(Sub() OpenDatabases(Now, True))
        Assert.Equal({"Error: Bestand bevat ongeldge data", "Error: Data kan niet geladen worden"}, shown)
    End Sub

    <Fact>
    Public Sub KeepsTodayAndTheNextFourDaysAndFetchesNoneAgain()
        ' The files for yesterday and for the fifth day fall outside today plus four days and must
        ' be deleted. The file for two days ahead is kept and read, and its single row shows that
        ' no fetch replaced it.
        WriteDay(Now.AddDays(-1))
        WriteDay(Now.AddDays(5))
        WriteDay(Now.AddDays(2), Row(3, dtol(Now.AddDays(2).Date) + 600, 60, 1, "Bewaard"))
        Assert.Empty(Messages(Sub() OpenDatabases(Now.AddDays(2), True)))
        Assert.False(File.Exists(DayFile(-1)))
        Assert.False(File.Exists(DayFile(5)))
        Assert.Equal("Bewaard", dv.Table.Rows(0)("T"))
        Assert.Equal(1, dv.Table.Rows.Count)
    End Sub

    <Fact>
    Public Sub DayButtonsShowThatDay()
        f = Started()
        Dim buttons() As ToolBarButton = {f.ToolBarButton1, f.ToolBarButton2, f.ToolBarButton3, f.ToolBarButton4, f.ToolBarButton5}
        ' Clicking runs from the fifth day back to today, so each click changes the shown day. d0
        ' is that day's midnight in minutes.
        For days As Integer = 4 To 0 Step -1
            Click(buttons(days))
            Dim d0 As Integer = dtol(Now.AddDays(days).Date)
            Assert.Equal(d0, Field(f, "d0"))
            Assert.Equal(datum(Now.AddDays(days), True), f.Label1.Text)
            Assert.Equal("FBTV - " & datum(Now.AddDays(days), True), f.Text)
            ' Each fetched day holds the schedule's 07:30 programme on channel 1.
            Assert.Equal(1, dv.Table.Select("Z = 1 AND S = " & d0 + 450).Length)
            Assert.True(File.Exists(DayFile(days)))
        Next
    End Sub

    <Fact>
    Public Sub RedLineMarksNowOnTodayOnly()
        f = Started()
        ' x of dNow in the 3-pixel-per-minute buffer; dNow may lag dtol(Now) by one minute if the
        ' minute turned during the start.
        Dim x As Integer = 3 * (Field(f, "dNow") - dtol(Now.Date))
        Assert.InRange(CInt(Field(f, "dNow")), dtol(Now) - 1, dtol(Now))
        Dim buffer As Bitmap = Field(f, "buffer")
        Assert.Equal(Color.Red.ToArgb(), buffer.GetPixel(x, zH * 2).ToArgb())
        Click(f.ToolBarButton2)
        ' The second button shows another day, and the redrawn buffer has no red line at that x.
        Assert.NotEqual(Color.Red.ToArgb(), buffer.GetPixel(x, zH * 2).ToArgb())
    End Sub

End Class
