' Keeps a local cache of per-day gzip-compressed XML program data in the executable's folder and
' loads one day into the shared ds and dv over table "p". OpenDatabases first deletes cached days
' outside today through today+4, then downloads the requested day if its file is missing, and only
' when asked decompresses it through gzip.Decompress into temp.tmp and reads it against fbtv.xsd.
' initdb supplies an empty typed set beforehand. Failures are reported by message box, not thrown.
Imports System.Net
Imports System.IO
Imports System.IO.Compression
Imports System.Data
Module Database

    Public ds As DataSet
    Public dv As DataView
    ''' <summary>
    ''' Directory of the assembly's first module; the schema, every .dat file and temp.tmp are all
    ''' resolved against it.
    ''' </summary>
    Dim pad As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)

    ' An empty ds and dv typed by fbtv.xsd, so the grid draws before any day is loaded.
    Public Sub initdb()
        ds = New DataSet
        ds.ReadXmlSchema(pad & "\fbtv.xsd")
        dv = New DataView(ds.Tables("p"))
    End Sub

    ''' <summary>
    ''' dD picks the day; with lDs False only pruning and downloading happen and ds and dv are left
    ''' as they were. A day outside the five-day window, such as today+5, is downloaded now but
    ''' deleted by the next call's pruning.
    ''' </summary>
    Public Sub OpenDatabases(ByVal dD As Date, ByVal lDs As Boolean)

        Dim i As String, TBD() As String
        Dim verwijderen As Boolean
        Dim downloaden As Boolean = False
        Dim j As Integer
        Dim gDs(5) As String
        Dim response As WebResponse
        Dim rStream As Stream
        Dim fStream As Stream
        ' Declares 4097 elements, but each read asks for at most 4096 bytes.
        Dim data(4096) As Byte
        Dim length As Integer
        Dim request As WebRequest

        gDs(0) = pad & "\" & dtos(Now.Date) & ".dat"
        gDs(1) = pad & "\" & dtos(Now.Date.AddDays(1)) & ".dat"
        gDs(2) = pad & "\" & dtos(Now.Date.AddDays(2)) & ".dat"
        gDs(3) = pad & "\" & dtos(Now.Date.AddDays(3)) & ".dat"
        gDs(4) = pad & "\" & dtos(Now.Date.AddDays(4)) & ".dat"

        'Verwijder alle databases die te oud zijn
        TBD = Directory.GetFiles(pad, "*.dat")

        For Each i In TBD
            verwijderen = True
            For j = 0 To 4
                ' Full-path match with either separator, so any .dat outside today and the next
                ' four days is deleted.
                If i.Replace("\", "/") = gDs(j).Replace("\", "/") Then verwijderen = False
            Next
            If verwijderen Then
                File.Delete(i)
            End If
        Next
        ' The day is downloaded only when its file is absent.
        If File.Exists(pad & "\" & dtos(dD) & ".dat") Then
            downloaden = False
        Else
            downloaden = True
        End If

        If downloaden Then
            Try
                request = WebRequest.Create("http://www.tvdata.example/FBTV/" & dtos(dD) & ".gz")
                response = request.GetResponse
                rStream = response.GetResponseStream
                ' FileMode.Create overwrites any existing file; the gzip bytes are stored
                ' unchanged and decompressed only when a day is loaded.
                fStream = New FileStream(pad & "\" & dtos(dD) & ".dat", FileMode.Create)

                length = rStream.Read(data, 0, 4096)
                While length > 0
                    fStream.Write(data, 0, length)
                    length = rStream.Read(data, 0, 4096)
                End While
                fStream.Close()
                response.Close()
            Catch ex As Exception
                ' A download that breaks off leaves no partial file, so the next call fetches
                ' the day again.
                If fStream IsNot Nothing Then
                    fStream.Close()
                    File.Delete(pad & "\" & dtos(dD) & ".dat")
                End If
                If response IsNot Nothing Then response.Close()
                MessageBox.Show("Error: data kan niet gedownload worden")
            End Try
        End If

        If lDs Then
            Dim sourcestream, destinationstream As Stream
            ' ds is replaced before the Try, so if loading fails ds is a new set while dv still
            ' refers to the previous view.
            ds = New DataSet
            Try 'Read the database        
                ds.ReadXmlSchema(pad & "\fbtv.xsd")
                sourcestream = New FileStream(pad & "\" & dtos(dD) & ".dat", FileMode.Open, FileAccess.Read)
                destinationstream = New FileStream(pad & "\temp.tmp", FileMode.Create)
                gzip.Decompress(sourcestream, destinationstream)
                sourcestream.Close()
                destinationstream.Close()
                ds.ReadXml(pad & "\temp.tmp")
                File.Delete(pad & "\temp.tmp")
                dv = New DataView(ds.Tables("p"))
                ' The view lists Unchanged and Deleted rows at their original values, so rows
                ' added to ds afterwards are not shown.
                dv.RowStateFilter = DataViewRowState.OriginalRows
            Catch ex As Exception
                MessageBox.Show("Error: Data kan niet geladen worden")
            End Try
        End If

    End Sub

    Public Class gzip
        Private Shared msg As String
        ''' <summary>
        ''' Wraps source in a GZipStream and pumps it into destination; bad data is reported and
        ''' swallowed, so the caller goes on to read whatever reached destination.
        ''' </summary>
        Public Shared Sub Decompress(ByVal source As Stream, ByVal destination As Stream)
            Dim dest As Stream
            Try
                dest = New GZipStream(source, CompressionMode.Decompress)
                Pump(dest, destination)
            Catch ex As Exception
                msg = "Error: Bestand bevat ongeldge data"
                MsgBox(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Copies until Read returns 0, writing exactly the count each read returns.
        ''' </summary>
        Public Shared Sub Pump(ByVal input As Stream, ByVal output As Stream)
            Dim bytes As Byte() = New Byte(4096) {}
            Dim n As Integer
            n = input.Read(bytes, 0, bytes.Length)
            Do While (n > 0)
                output.Write(bytes, 0, n)
                n = input.Read(bytes, 0, bytes.Length)
            Loop
        End Sub
    End Class
End Module
