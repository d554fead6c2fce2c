' Draws and scrolls a touch TV-guide grid for one day of listings. Programme blocks from the dv
' data view are drawn once into large off-screen bitmaps: a channel-name column, a time ruler and
' the grid at 3 pixels per minute. Drag handlers then copy the visible window into the picture
' boxes' smaller bitmaps. Startup runs from the splash shown in Form1_Load through the one-shot
' Timer2 into load2, which restores the saved orientation, opens the day's data and calls teken.
' The horizontal offset nX, vertical offset nY1 and day start d0 are shared by all drawing and
' touch handlers; a press held still on the grid lets Tdetail show the programme under the finger
' in Form2.
Imports Microsoft.WindowsCE.Forms
Imports Microsoft.WindowsMobile.PocketOutlook
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.SqlTypes
Imports Microsoft.Win32


Partial Public Class Form1

#Region "Variabelen"
    Dim nklik As Integer
    Dim nX As Integer   'x-positie muis
    Dim nX0 As Integer  'x-positie bij start slepen
    Dim nY As Integer   'y-positie muis
    Dim nY0 As Integer  'y-positie bij start slepen
    ''' <summary>
    ''' Vertical scroll offset shared by the grid and the name column, kept between 0 and 306 minus
    ''' the visible grid height.
    ''' </summary>
    Dim nY1 As Integer  'y-positie bij slepen
    Public aZ(17) As String ' Kanaalnamen
    Dim tStep As Integer
    Dim dNow As Integer
    ''' <summary>
    ''' Grid x for a minute value m is 3 * (m - d0), so one day spans 4320 pixels.
    ''' </summary>
    Dim d0 As Integer                       'begintijd in long
    Dim d0T As DateTime                     'begintijd
    Dim dNu As DateTime                     'actuele datum&tijd
    ''' <summary>
    ''' bz holds the whole 17-row channel-name column; zbmp receives the vertically scrolled copy
    ''' shown in PictureBox2.
    ''' </summary>
    Dim zbmp As New Bitmap(60, 306, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
    Dim bz As New Bitmap(60, 306, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
    ''' <summary>
    ''' bt is the 260-pixel visible window of the full time ruler btgroot, whose 5100 pixels cover
    ''' 1700 minutes at 3 pixels per minute.
    ''' </summary>
    Dim bt As New Bitmap(260, zH, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
    Dim btgroot As New Bitmap(5100, zH, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
    Dim tijdbuf As Graphics
    Dim teller As Integer
    Dim pb As Graphics
    Dim tbmps As Graphics
    ''' <summary>
    ''' PictureBox1 shows the 260x306 window pbbmp cut from the full grid buffer, so nX can range
    ''' from 0 to 5100 - 260 = 4840.
    ''' </summary>
    Dim pbbmp As New Bitmap(260, 306, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
    Dim buffer As New Bitmap(5100, 306, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
    Dim tstart As Date
    Dim xstart As Integer
    Const regPath As String = "SOFTWARE\FBTV"
    ''' <summary>
    ''' Minute and buffer y of the last touch on the grid, read by Tdetail_Tick to find the
    ''' programme.
    ''' </summary>
    Dim xDetail As Integer
    Dim ydetail As Integer
    ''' <summary>
    ''' Press point used to tell a still hold from a drag.
    ''' </summary>
    Dim xDown As Integer
    Dim yDown As Integer
#End Region

#Region "Formuleren"

    ''' <summary>
    ''' Opens the FBTV settings key, or a named subkey under it, writable in the current-user hive.
    ''' When the key is missing, the error is shown and Nothing is returned, so a caller must check
    ''' for Nothing and close any key it gets.
    ''' </summary>
    Private Function GetRegKey(ByVal keyName As String, ByVal value As String) As RegistryKey
        Dim rKey As RegistryKey
        '***SOFTWARE KEY****
        Dim fullPath As String = regPath
        If keyName <> String.Empty Then
            fullPath = "SOFTWARE\FBTV\" & keyName
        End If
        rKey = Nothing

        Try
            rKey = Registry.CurrentUser.OpenSubKey(fullPath, True)

            'Doesn't exist
            If rKey Is Nothing Then
                Throw New Exception("Registry Sub Key '" + fullPath + " does not exist.  Please create first before performing this task.")
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try

        Return rKey
    End Function

    ''' <summary>
    ''' Makes sure subKeyName exists under the FBTV key and writes name=value when name is not
    ''' empty. If the FBTV key itself is absent, rKey is Nothing and the resulting exception is
    ''' caught and shown. load2 creates that key at startup. Both keys are closed in Finally on
    ''' every path.
    ''' </summary>
    Private Sub CreateRegKey(ByVal subKeyName As String, ByVal name As String, ByVal value As String)
        Dim rKey As RegistryKey = Nothing
        Dim rSubKey As RegistryKey = Nothing
        Try
            rKey = Registry.CurrentUser.OpenSubKey(regPath, True)
            rSubKey = rKey.OpenSubKey(subKeyName, True)
            If rSubKey Is Nothing Then
                rSubKey = rKey.CreateSubKey(subKeyName)
            End If

            If name <> String.Empty Then
                rSubKey.SetValue(name, value)
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        Finally
            If rKey IsNot Nothing Then
                rKey.Close()
            End If
            If rSubKey IsNot Nothing Then
                rSubKey.Close()
            End If
        End Try
    End Sub

    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

    End Sub

    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Right Then

        End If
        If e.KeyCode = Keys.Left Then

        End If
    End Sub
    ''' <summary>
    ''' Only shows the splash; the rest of the setup runs from Timer2_Tick through load2, which
    ''' disposes the splash when done.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmSplash.Show()
    End Sub
    Private Sub load2()
        ' CreateSubKey opens the settings key or creates it, so a first run has a key to read and
        ' CreateRegKey later finds its parent. Ori defaults to "P"; "L" selects the 270-degree
        ' landscape, and only when OS exceeds 4.
        Dim rKey As RegistryKey = Registry.CurrentUser.CreateSubKey(regPath)
        initdb()
        If OS > 4 Then
            If rKey.GetValue("Ori", "P") = "L" Then
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle270
            Else
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
            End If

        End If
        rKey.Close()
        aZ(1) = "Ned 1"
        aZ(2) = "Ned 2"
        aZ(3) = "Ned 3"
        aZ(4) = "RTL 4"
        aZ(5) = "RTL 5"
        aZ(6) = "SBS 6"
        aZ(7) = "RTL 7"
        aZ(8) = "RTL 8"
        aZ(9) = "NET 5"
        aZ(10) = "Veronica"
        aZ(11) = "Een"
        aZ(12) = "Ketnet/Canvas"
        aZ(13) = "BBC 1"
        aZ(14) = "BBC 2"
        aZ(15) = "Discovery"
        aZ(16) = "Nat Geo"
        aZ(17) = "Animal Pl."

        ' d0 becomes today's midnight, and OpenDatabases loads today's data before anything is
        ' drawn.
        d0 = dtol(Now.Date)
        OpenDatabases(Now, True)

        nklik = 0
        ' The view starts 15 minutes (45 pixels) before the current time of day: at 20:00, minute
        ' 1200 gives 3*1200 - 45 = 3555. Before 00:15 the result is negative and is clamped to 0.
        nX = 3 * (dtol(Now) Mod 1440) - 45
        If nX < 0 Then nX = 0
        nX0 = 0
        nY = 0
        nY0 = 0

        ' pb must exist before teken runs, because teken draws through it.
        pb = Graphics.FromImage(pbbmp)
        teken(d0)

        frmSplash.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds every off-screen image for the day starting at bitmapstart, then copies the current
    ''' window to the picture boxes. Callers pass d0; the title, the label and the red now-line use
    ''' d0 directly.
    ''' </summary>
    Private Sub teken(ByVal bitmapstart As Integer)

        Dim gbuffer As Graphics = Graphics.FromImage(buffer)
        Dim row As DataRowView
        Dim xX As Integer
        Dim vx As Integer
        Dim dT As DateTime
        Dim tv As DataView
        Dim zender As Integer
        Dim aFont As New Font("Tahoma", 8, FontStyle.Regular)

        Dim g As Graphics = Graphics.FromImage(bz)
        Dim zwart As Brush = New SolidBrush(Color.Black)
        Dim pgray As Pen = New Pen(Color.FromArgb(80, 80, 80), 1)
        Dim prood As Pen = New Pen(Color.Red, 1)
        Dim pwit As Pen = New Pen(Color.FromArgb(160, 160, 160), 1)
        Dim bwit As Brush = New SolidBrush(Color.AntiqueWhite)
        Dim bblok As SolidBrush = New SolidBrush(Color.DarkGray)

        Label1.Text = datum(ltod(d0), True)
        Label1.Refresh()
        Me.Text = "FBTV - " & datum(ltod(d0), True)


        ' Clearing the whole grid first removes blocks left from a previously drawn day.
        gbuffer.FillRectangle(zwart, 0, 0, 5100, 306)

        For vx = 1 To 17
            'teken naamcolom; vaste tijdbalk
            g.FillRectangle(zwart, 0, zH * vx - zH, 60, zH)
            g.DrawLine(pgray, 0, zH * vx - 1, 60, zH * vx - 1)
            g.DrawString(aZ(vx), aFont, bwit, 3, zH * vx - zH)


        Next vx

        'Teken tijdbalk bij slepen
        tbmps = Graphics.FromImage(bt)
        tijdbuf = Graphics.FromImage(btgroot)
        tijdbuf.FillRectangle(zwart, 0, 0, 5100, zH)
        ' Puts a ruler tick and an HH:mm label every 15 minutes across 1700 minutes; for example,
        ' 90 minutes after the start lands at x 270.
        For vx = 0 To 1700 Step 15
            dT = ltod(bitmapstart)
            dT = dT.AddMinutes(vx)
            tijdbuf.DrawLine(pgray, vx * 3, 0, vx * 3, zH)
            tijdbuf.DrawString(Format(dT.Hour, "00") & ":" & Format(dT.Minute, "00"), aFont, bwit, vx * 3 + 2, 1)
        Next vx
        tijdbuf.DrawLine(pgray, 0, zH - 1, 5100, zH - 1)
        vx = 0
        ' Walks a copy of dv with the same filter and sort. Each row gives a 1-based channel row
        ' Z, start S, length L, colour code C and title T.
        tv = New DataView(dv.Table, dv.RowFilter, dv.Sort, DataViewRowState.CurrentRows)
        For Each row In tv
            vx += 1
            'teken blokje
            zender = row("Z")
            ' Example: S = bitmapstart + 60 and L = 30 give xX 180. The fill starts at 181 with
            ' width 3*90 - 180 - 1 = 89, so it ends at x 270 and leaves x 180 for the light
            ' separator line.
            xX = 3 * (row("S") - bitmapstart)
            ' A programme that starts before the bitmap's day is drawn from the left edge
            ' instead of at a negative x, up to its real end.
            If xX < 0 Then xX = -1
            ' Only the low four bits of C pick the block colour from aC.
            bblok.Color = aC(row("C") And &HF)
            gbuffer.FillRectangle(bblok, xX + 1, zH * zender - zH, 3 * (row("S") + row("L") - bitmapstart) - xX - 1, zH - 1)
            gbuffer.DrawLine(pwit, xX, zH * zender - zH, xX, zH * zender - 2)
            gbuffer.DrawLine(pgray, xX, zH * zender - 1, 3 * (row("S") + row("L") - bitmapstart), zH * zender - 1)
            If xX < 0 Then xX = -1
            gbuffer.DrawString(row("T"), aFont, bwit, xX + 3, zH * zender - zH)

            ' Every 50 rows the partly drawn grid is pushed to the screen, so long listings appear
            ' step by step; then the counter restarts.
            If vx >= 50 Then
                pb.DrawImage(buffer, -nX, 0)
                PictureBox1.Image = pbbmp
                PictureBox1.Refresh()
                vx = 0
            End If
        Next
        dNow = dtol(Now)
        ' The red line marks the current time relative to d0 and covers only the first 11 channel
        ' rows. For a later day the x is negative, so it falls outside the bitmap.
        gbuffer.DrawLine(prood, 3 * (dNow - d0), 0, 3 * (dNow - d0), zH * 11)
        pb.DrawImage(buffer, -nX, 0)
        PictureBox1.Image = pbbmp

        PictureBox2.Image = bz
        tbmps.DrawImage(btgroot, -nX, 0)
        PictureBox3.Image = bt
        PictureBox2.Refresh()
        PictureBox3.Refresh()
    End Sub

    ''' <summary>
    ''' Builds a 16x16 battery icon over image 6. The bar height is Int(percent / 8.33), so 100%
    ''' gives 12 pixels and 50% gives 6, rising from y 15. The bar is green above 60, yellow above
    ''' 30 and red otherwise, with a darker 1-pixel left edge. If the status call fails, percent
    ''' stays 0 and the bar is red and empty.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim pvState As New SYSTEM_POWER_STATUS_EX
        Dim percent As Integer

        Dim bmp As New Bitmap(16, 16, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
        Dim g As Graphics
        If GetSystemPowerStatusEx(pvState, False) = 1 Then
            percent = pvState.BatteryLifePercent
        End If

        g = Graphics.FromImage(bmp)

        Dim ia As New System.Drawing.Imaging.ImageAttributes
        ia.SetColorKey(Color.White, Color.White)
        Dim r As New Rectangle(0, 0, 16, 16)
        g.DrawImage(ImageList1.Images(6), 0, 0)

        Dim donker As Brush
        Dim bact As Brush
        If percent > 60 Then
            bact = New SolidBrush(Color.FromArgb(0, 255, 0))
            donker = New SolidBrush(Color.FromArgb(0, 127, 0))
        ElseIf percent > 30 Then
            bact = New SolidBrush(Color.FromArgb(255, 255, 0))
            donker = New SolidBrush(Color.FromArgb(127, 127, 0))
        Else
            bact = New SolidBrush(Color.FromArgb(255, 0, 0))
            donker = New SolidBrush(Color.FromArgb(127, 0, 0))
        End If
        g.FillRectangle(bact, 5, 15 - CInt(Int(percent / 8.33)), 6, CInt(Int(percent / 8.33)))
        g.FillRectangle(donker, 5, 15 - CInt(Int(percent / 8.33)), 1, CInt(Int(percent / 8.33)))
        ' The generated icon always takes index 7: the previous one is removed before the new one
        ' is added, so ToolBarButton7 can keep pointing at 7.
        If ImageList1.Images.Count = 8 Then
            ImageList1.Images.RemoveAt(7)
        End If
        ' On AC power a lightning overlay is drawn, with white keyed out as transparent.
        If pvState.ACLineStatus = 1 Then
            g.DrawImage(My.Resources.bliksem, r, 0, 0, 16, 16, GraphicsUnit.Pixel, ia)
        End If
        g.Dispose()
        ia.Dispose()
        bact.Dispose()
        donker.Dispose()
        ImageList1.Images.Add(bmp)
        ToolBarButton7.ImageIndex = 7
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' On exit a landscape screen is turned back to portrait and "L" is saved, so load2 restores
    ''' landscape on the next start; portrait saves "P".
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        If OS > 4 Then
            If SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Then
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
                CreateRegKey("", "Ori", "L")
            Else
                CreateRegKey("", "Ori", "P")
            End If
        End If
        Application.Exit()
    End Sub

    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        ' The anchor is the current offset plus the touch y, so nY0 - e.Y in MouseMove moves the
        ' column with the finger.
        nY0 = nY1 + e.Y
        ydetail = nY1 + e.Y

    End Sub

    Private Sub PictureBox2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseMove
        Dim gz As Graphics = Graphics.FromImage(zbmp)
        Dim piTVheight As Integer
        ' The visible grid is 186 pixels high in landscape or on screens under 300 pixels,
        ' otherwise 266. The offset is clamped to 0..306 minus that height; for 266 the maximum is
        ' 40.
        If OS > 4 Then
            If SystemSettings.ScreenOrientation = ScreenOrientation.Angle270 Or Screen.PrimaryScreen.Bounds.Height < 300 Then
                piTVheight = 186
            Else
                piTVheight = 266
            End If
        Else
            If Screen.PrimaryScreen.Bounds.Height < 300 Then
                piTVheight = 186
            Else
                piTVheight = 266
            End If
        End If
        nY1 = nY0 - e.Y
        If nY1 < 0 Then
            nY1 = 0
        End If
        If nY1 > 306 - piTVheight Then
            nY1 = 306 - piTVheight
        End If

        ' The grid and the name column are redrawn with the same vertical offset, so the rows stay
        ' aligned.
        pb.DrawImage(buffer, -nX, -nY1)
        PictureBox1.Image = pbbmp
        gz.DrawImage(bz, 0, -nY1)
        PictureBox2.Image = zbmp
        PictureBox2.Refresh()
        PictureBox1.Refresh()
        ydetail = nY1 + e.Y
        gz.Dispose()
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click


    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' nX0 is the buffer x under the finger, and dividing by 3 turns it into minutes. For
        ' example, nX 3555 and e.X 45 give nX0 3600 and xDetail d0 + 1200. Tdetail then starts
        ' timing the hold.
        nX0 = nX + e.X
        xDetail = d0 + nX0 / 3
        ydetail = nY1 + e.Y
        tstart = Now
        xstart = e.X
        Tdetail.Enabled = True
        Taccelmeasure.Enabled = True
        xDown = e.X
        yDown = e.Y
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        ' Dragging left raises nX, clamped to the 0..4840 range of the buffer.
        nX = nX0 - e.X
        If nX < 0 Then
            nX = 0
        End If
        If nX > 4840 Then
            nX = 4840
        End If
        pb.DrawImage(buffer, -nX, -nY1)

        ' Past 4320 pixels (1440 minutes) the window's left edge is after midnight, so the next
        ' date is shown.
        If nX > 4320 Then
            Label1.Text = datum(ltod(d0).AddDays(1), True)
            Me.Text = "FBTV - " & datum(ltod(d0).AddDays(1), True)
            Label1.Refresh()
        Else
            Label1.Text = datum(ltod(d0), True)
            Me.Text = "FBTV - " & datum(ltod(d0), True)
            Label1.Refresh()
        End If
        PictureBox1.Image = pbbmp
        PictureBox1.Refresh()
        tbmps.DrawImage(btgroot, -nX, 0)
        PictureBox3.Image = bt
        PictureBox3.Refresh()
        ydetail = nY1 + e.Y
        xDetail = d0 + nX0 / 3
        ' Moving more than 2 pixels from the press point cancels the hold, so a drag never opens
        ' the details.
        If Math.Abs(e.X - xDown) > 2 Or Math.Abs(e.Y - yDown) > 2 Then
            Tdetail.Enabled = False
        End If
    End Sub


    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        ' xstart changes from the press x into the horizontal drag distance.
        xstart = e.X - xstart
        Tdetail.Enabled = False
        Taccelmeasure.Enabled = False

    End Sub

    ''' <summary>
    ''' Fires only when a press is held still, and disables itself so it fires once per press.
    ''' Select finds rows on channel z whose span S to S+L contains minute x, with both ends
    ''' included. At a boundary between two programmes both rows match and the first one returned is
    ''' shown; with no match nothing opens.
    ''' </summary>
    Private Sub Tdetail_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tdetail.Tick
        Dim rowarray As DataRow()
        Dim z, x As Integer
        ' Row number is 1-based and is found by integer division of the buffer y by the row
        ' height zH. For example, ydetail 40 gives row 3.
        z = Int(ydetail / zH) + 1
        x = xDetail
        Tdetail.Enabled = False
        rowarray = dv.Table.Select("S +L >= " & x.ToString & " AND S <= " & x.ToString & " AND Z =" & z.ToString)

        If rowarray.Length > 0 Then
            Form2.Show()
            Form2.setdata(rowarray(0))
        End If
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Tags 1 to 5 load today up to four days ahead, set d0 to that day's midnight and redraw.
        ' nX is kept, so the same clock time stays in view.
        If e.Button.Tag = 1 Then
            OpenDatabases(Now, True)
            d0 = dtol(Now.Date)
            teken(d0)
            Me.Refresh()
        End If
        If e.Button.Tag = 2 Then
            OpenDatabases(Now.AddDays(1), True)
            d0 = dtol(Now.AddDays(1).Date)
            teken(d0)
            Me.Refresh()
        End If
        If e.Button.Tag = 3 Then
            OpenDatabases(Now.AddDays(2), True)
            d0 = dtol(Now.AddDays(2).Date)
            teken(d0)
            Me.Refresh()
        End If
        If e.Button.Tag = 4 Then
            OpenDatabases(Now.AddDays(3), True)
            d0 = dtol(Now.AddDays(3).Date)
            teken(d0)
            Me.Refresh()
        End If
        If e.Button.Tag = 5 Then
            OpenDatabases(Now.AddDays(4), True)
            d0 = dtol(Now.AddDays(4).Date)
            teken(d0)
            Me.Refresh()
        End If
        ' Tag 6 toggles the orientation only when OS exceeds 4 and saves the choice. It then
        ' clamps nY1 to the new visible height, 186 or 266, so the window never runs past the
        ' bottom of the 306-pixel grid.
        If e.Button.Tag = 6 Then
            Dim gz As Graphics = Graphics.FromImage(zbmp)
            Dim piTVheight As Integer
            'screen orientation switch
            If OS > 4 Then
                If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Then
                    SystemSettings.ScreenOrientation = ScreenOrientation.Angle270
                    piTVheight = 186
                    CreateRegKey("", "Ori", "L")
                Else
                    SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
                    piTVheight = 266
                    CreateRegKey("", "Ori", "P")
                End If
            Else
                piTVheight = 266
            End If

            If nY1 > 306 - piTVheight Then nY1 = 306 - piTVheight
            pb.DrawImage(buffer, -nX, -nY1)
            PictureBox1.Image = pbbmp
            gz.DrawImage(bz, 0, -nY1)
            PictureBox2.Image = zbmp
            PictureBox2.Refresh()
            PictureBox1.Refresh()
            gz.Dispose()
        End If
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        load2()
    End Sub

    Private Sub Form1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' A tap in the 60x20 top-left corner jumps the grid and the ruler back to 15 minutes
        ' before the current time of day, as load2 does. The shown date and nY1 are left
        ' unchanged.
        If e.X < 60 And e.Y < 20 Then
            nX = 3 * (dtol(Now) Mod 1440) - 45
            If nX < 0 Then nX = 0
            pb.DrawImage(buffer, -nX, -nY1)
            PictureBox1.Image = pbbmp
            tbmps.DrawImage(btgroot, -nX, 0)
            PictureBox3.Image = bt
        End If

    End Sub
#End Region

End Class
