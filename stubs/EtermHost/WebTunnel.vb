' The web requests that WebInfo tunnels through the terminal connection (frames whose payload starts
' with 29h, WebInfo.vb): the answer goes back in frames 29 00 00 01 aa 2a, "m" or "r" (last), data,
' which the terminal's Socket hands to WebInfo.apidataresult, setting endreceive when the last arrives.
Public Module WebTunnel
    ''' <summary>
    ''' The answer to one request: payload is the frame without its envelope (from the 29h byte to
    ''' before the closing 03). Extension point: the web service answers here.
    ''' </summary>
    Public Function Answer(ByVal payload As Byte()) As Byte()
        Return Encoding.ASCII.GetBytes("HTTP/1.1 404 Not Found" & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf)
    End Function
End Module
