Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Reflection

''' <summary>
''' Drives Form1 as the program joins it: its default instance, its handlers and fields, the
''' day files beside FBTV.exe, and the message boxes that a run shows.
''' </summary>
Module Helpers

    Public ReadOnly pad As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)
    Public ReadOnly tvServer As New WebProxy("127.0.0.1", tvdata.Server.Port)

    ' The TV data stand-in runs beside the tests, and FBTV reaches it as its proxy.
    Sub New()
        Dim serve As New Threading.Thread(Sub() tvdata.Server.Main({Path.Combine(pad, "schedule.txt")}))
        serve.IsBackground = True
        serve.Start()
        For wait As Integer = 1 To 100
            If NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpListeners().Any(Function(l) l.Port = tvdata.Server.Port) Then Exit For
            Threading.Thread.Sleep(50)
        Next
        WebRequest.DefaultWebProxy = tvServer
    End Sub

    Function Run(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    Function Field(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Sub Pump(ByVal done As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(20)
        Do Until done() OrElse Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Runs work, closing each message box that it shows; returns their texts.</summary>
    Function Messages(ByVal work As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                        seen.Add(Field(box, "msgbox_text"))
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            work()
        Finally
            closer.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>A new default Form1, shown and loaded as at the program's start.</summary>
    Function Started(Optional ByRef shown As List(Of String) = Nothing) As Form1
        Global.FBTV.My.MyProject.Forms.Form1 = Nothing
        Dim f As Form1 = Global.FBTV.My.MyProject.Forms.Form1
        ' The real pointer stays off the window, so that only the test moves the mouse.
        Cursor.Position = New Point(Screen.PrimaryScreen.Bounds.Right - 1, Screen.PrimaryScreen.Bounds.Bottom - 1)
        shown = Messages(Sub()
                             f.Show()
                             Pump(Function() Not f.Timer2.Enabled)
                         End Sub)
        Return f
    End Function

    ''' <summary>Writes a day's file as the server sends it: gzip of table p.</summary>
    Sub WriteDay(ByVal d As Date, ByVal ParamArray rows() As String)
        Using gz As New GZipStream(File.Create(Path.Combine(pad, dtos(d) & ".dat")), CompressionMode.Compress)
            Dim xml As Byte() = Text.Encoding.UTF8.GetBytes("<fbtv>" & String.Concat(rows) & "</fbtv>")
            gz.Write(xml, 0, xml.Length)
        End Using
    End Sub

    Function Row(ByVal z As Integer, ByVal s As Integer, ByVal l As Integer, ByVal c As Integer, ByVal t As String) As String
        Return String.Format("<p><Z>{0}</Z><S>{1}</S><L>{2}</L><C>{3}</C><T>{4}</T></p>", z, s, l, c, t)
    End Function

End Module
