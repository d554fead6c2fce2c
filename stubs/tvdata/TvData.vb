' Stand-in for the TV data server (http://www.tvdata.example/FBTV/), which can't be reached from
' here. It listens on 127.0.0.1:8931 as an HTTP proxy: FBTV keeps its URL and reaches it through
' http_proxy. GET of /FBTV/<yyyyMMdd>.gz answers with the gzip of that day's listing in the shape
' of fbtv.xsd, computed from the schedule file named on the command line; any other path gets a 404.
' Schedule lines: channel;start (HH:mm);minutes;category;title.
Imports System.Data
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

Public Module Server

    Public Const Port As Integer = 8931

    Public Sub Main(ByVal args() As String)
        Dim listener As New TcpListener(IPAddress.Loopback, Port)
        listener.Start()
        Console.WriteLine("tvdata: listening on 127.0.0.1:" & Port)
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim request As String = reader.ReadLine()
                Do Until String.IsNullOrEmpty(reader.ReadLine())
                Loop
                Console.WriteLine("tvdata: " & request)
                Dim body As Byte() = Nothing
                Dim day As Date
                Dim m As Match = Regex.Match(If(request, ""), "^GET (http://[^/]+)?/FBTV/(\d{8})\.gz ")
                If m.Success AndAlso Date.TryParseExact(m.Groups(2).Value, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, day) Then
                    body = Listing(args(0), day)
                End If
                Dim head As Byte() = Encoding.ASCII.GetBytes(If(body Is Nothing, "HTTP/1.0 404 Not Found", "HTTP/1.0 200 OK") & vbCrLf & _
                    "Content-Type: application/gzip" & vbCrLf & "Content-Length: " & If(body Is Nothing, 0, body.Length) & vbCrLf & _
                    "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                If body IsNot Nothing Then stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub

    ''' <summary>The day's programmes as table p, gzipped; S counts minutes from 1-1-2000 as FBTV's dtol does.</summary>
    Function Listing(ByVal schedule As String, ByVal day As Date) As Byte()
        Dim ds As New DataSet("fbtv")
        Dim p As DataTable = ds.Tables.Add("p")
        For Each column As String In {"Z", "S", "L", "C"}
            p.Columns.Add(column, GetType(Integer))
        Next
        p.Columns.Add("T", GetType(String))
        Dim dayStart As Integer = CInt((day - #1/1/2000#).TotalMinutes)
        For Each line As String In File.ReadAllLines(schedule)
            Dim f() As String = line.Split(";"c)
            If f.Length = 5 Then p.Rows.Add(CInt(f(0)), dayStart + CInt(TimeSpan.Parse(f(1)).TotalMinutes), CInt(f(2)), CInt(f(3)), f(4))
        Next
        Using buffer As New MemoryStream
            Using gz As New GZipStream(buffer, CompressionMode.Compress)
                ds.WriteXml(gz)
            End Using
            Return buffer.ToArray()
        End Using
    End Function

End Module
