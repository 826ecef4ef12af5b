' The web requests that WebInfo tunnels through the terminal connection (frames whose payload starts
' with 29h, WebInfo.vb): the answer goes back in frames 29 00 00 01 aa 2a, "m" or "r" (last), data,
' which the terminal's Socket hands to WebInfo.apidataresult, setting endreceive when the last arrives.
' Stands in for the host's web service behind the tunnel (GET /eTermServices/dynamic/index): its page
' lists the host's flights; "bo=lcc" asks for the LCC distribution page. Pages go gzipped, as the
' requests accept.
Imports System.IO.Compression
Imports System.Text.RegularExpressions

Public Module WebTunnel
    ''' <summary>
    ''' The answer to one request: payload is the frame without its envelope (from the 29h byte to
    ''' before the closing 03), the HTTP request after the zero bytes of its head.
    ''' </summary>
    Public Function Answer(ByVal payload As Byte()) As Byte()
        Dim request As String = Encoding.ASCII.GetString(payload)
        Dim m As Match = Regex.Match(request, "GET (/eTermServices/dynamic/index)(\?[^ ]*)? HTTP")
        If Not m.Success Then
            Return Encoding.ASCII.GetBytes("HTTP/1.1 404 Not Found" & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf)
        End If
        Dim title As String = If(m.Groups(2).Value.Contains("bo=lcc"), "LCC分销系统", "运价查询")
        Dim page As New StringBuilder("<!DOCTYPE html>" & vbLf & "<html><head><meta charset=""utf-8""><title>" & title & "</title></head><body>" & vbLf)
        page.Append("<h2>" & title & "</h2>" & vbLf & "<table border=""1"">" & vbLf & "<tr><th>航线</th><th>航班</th><th>起飞</th><th>到达</th><th>机型</th><th>舱位</th></tr>" & vbLf)
        SyncLock HostData.Lock
            For Each fl As Flight In HostData.Flights
                page.Append("<tr><td>" & fl.Pair & "</td><td>" & fl.Number & "</td><td>" & fl.Departs & "</td><td>" & fl.Arrives & "</td><td>" & fl.Plane & "</td><td>" & String.Join(" ", fl.Classes) & "</td></tr>" & vbLf)
            Next
        End SyncLock
        page.Append("</table>" & vbLf & "</body></html>" & vbLf)
        Dim body As New IO.MemoryStream()
        Using gz As New GZipStream(body, CompressionMode.Compress, True)
            Dim data As Byte() = Encoding.UTF8.GetBytes(page.ToString())
            gz.Write(data, 0, data.Length)
        End Using
        Dim head As String = "HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf &
                             "Content-Encoding: gzip" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & vbCrLf
        Return Encoding.ASCII.GetBytes(head).Concat(body.ToArray()).ToArray()
    End Function
End Module
