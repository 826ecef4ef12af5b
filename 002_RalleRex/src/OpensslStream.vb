Imports System.Net.Sockets
Imports System.Runtime.InteropServices

''' <summary>
''' Wraps an already connected socket in an OpenSSL client session through P/Invoke. Authenticate
''' must run first, because Write and BeginRead both use the session handle it creates.
''' </summary>
Public Class opensslStream
    ''' <summary>
    ''' Every import uses the Cdecl convention because OpenSSL exports plain C functions. The IntPtr
    ''' values they return are native pointers owned by the library.
    ''' </summary>
    <DllImport("libeay32.dll", EntryPoint:="BIO_new_socket", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function BIO_new_socket(ByVal socket As IntPtr, ByVal flag As Int32) As IntPtr
    End Function
    <DllImport("libeay32.dll", EntryPoint:="OPENSSL_add_all_algorithms_noconf", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Sub OPENSSL_add_all_algorithms_noconf()
    End Sub

    ''' <summary>
    ''' Per OpenSSL, this returns 1 when the handshake completes and 0 or a negative value
    ''' otherwise. Authenticate returns that value to its caller unchanged.
    ''' </summary>
    <DllImport("ssleay32.dll", EntryPoint:="SSL_connect", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_connect(ByVal sslSocket As IntPtr) As Int32
    End Function
    <DllImport("ssleay32.dll", EntryPoint:="SSL_CTX_new", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_CTX_new(ByVal ptr As IntPtr) As IntPtr
    End Function
    <DllImport("ssleay32.dll", EntryPoint:="SSL_CTX_free", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Sub SSL_CTX_free(ByVal ssl As IntPtr)
    End Sub
    <DllImport("ssleay32.dll", EntryPoint:="SSL_get_error", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_get_error(ByVal ssl As IntPtr, ByVal ret As Int32) As Int32
    End Function
    <DllImport("ssleay32.dll", EntryPoint:="SSL_library_init", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_library_init() As Int32
    End Function
    <DllImport("ssleay32.dll", EntryPoint:="SSL_new", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_new(ByVal ptr As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' The managed array is marshalled as the buffer. The result is the number of bytes
    ''' transferred, or a value of 0 or less on failure.
    ''' </summary>
    <DllImport("ssleay32.dll", EntryPoint:="SSL_read", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_read(ByVal ssl As IntPtr, ByVal buf As [Byte](), ByVal num As Int32) As Int32
    End Function
    <DllImport("ssleay32.dll", EntryPoint:="SSL_set_fd", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Sub SSL_set_fd(ByVal ssl As IntPtr, ByVal sd As IntPtr)
    End Sub
    <DllImport("ssleay32.dll", EntryPoint:="SSL_set_bio", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Sub SSL_set_bio(ByVal ssl As IntPtr, ByVal BioRbio As IntPtr, ByVal BioWbio As IntPtr)
    End Sub
    <DllImport("ssleay32.dll", EntryPoint:="SSL_shutdown", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_shutdown(ByVal ssl As IntPtr) As Int32
    End Function
    <DllImport("ssleay32.dll", EntryPoint:="SSL_write", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_write(ByVal ssl As IntPtr, ByVal buf As [Byte](), ByVal num As Int32) As Int32
    End Function

    <DllImport("ssleay32.dll", EntryPoint:="TLSv1_client_method", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function TLSv1_client_method() As IntPtr
    End Function
    <DllImport("ssleay32.dll", EntryPoint:="SSLv23_client_method", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSLv23_client_method() As IntPtr
    End Function
    ''' <summary>
    ''' The integer selects the OpenSSL file encoding constant, such as PEM or ASN1.
    ''' </summary>
    <DllImport("ssleay32.dll", EntryPoint:="SSL_CTX_use_certificate_file", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_CTX_use_certificate_file(ByVal ssl As IntPtr, ByVal file As String, ByVal n As Int32) As IntPtr
    End Function
    <DllImport("ssleay32.dll", EntryPoint:="SSL_CTX_use_PrivateKey_file", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_CTX_use_PrivateKey_file(ByVal ssl As IntPtr, ByVal file As String, ByVal n As Int32) As IntPtr
    End Function
    <DllImport("ssleay32.dll", EntryPoint:="SSL_CTX_check_private_key", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function SSL_CTX_check_private_key(ByVal ssl As IntPtr) As IntPtr
    End Function
    Dim _mySocket As System.Net.Sockets.Socket
    ''' <summary>
    ''' Context created in Authenticate, holding the chosen protocol method; the session in
    ''' ssl_socket is built from it.
    ''' </summary>
    Dim sslCtx As IntPtr
    ''' <summary>
    ''' Per-connection SSL handle; it stays zero until Authenticate gets past context creation.
    ''' </summary>
    Public ssl_socket As IntPtr
    Dim bytesRead As Int32
    Delegate Function readdataDelegate(ByVal ol As opensslStream)
    ''' <summary>
    ''' The delegate runs sslread.readdata with this instance, so that routine can reach _data and
    ''' ssl_socket.
    ''' </summary>
    Dim readDel As New readdataDelegate(AddressOf sslread.readdata)
    ''' <summary>
    ''' Holds the buffer given to BeginRead, then is replaced in EndRead by whatever the delegate
    ''' returned.
    ''' </summary>
    Public _data() As Byte
    Public _ar As IAsyncResult

    Public Sub New(ByVal mySocket As System.Net.Sockets.Socket)
        _mySocket = mySocket
    End Sub

    ''' <summary>
    ''' "TLS", matched case-insensitively, selects the TLSv1 client method. Any other string, for
    ''' example "SSL", selects SSLv23 negotiation. The result is either an SSL_get_error code or the
    ''' SSL_connect result.
    ''' </summary>
    Public Function Authenticate(ByVal protocol As String) As Int32

        ' Registers OpenSSL's ciphers and digests; this runs again on every call.
        SSL_library_init()

        If UCase(protocol) = "TLS" Then
            sslCtx = SSL_CTX_new(TLSv1_client_method())
        Else
            sslCtx = SSL_CTX_new(SSLv23_client_method())
        End If

        If sslCtx = IntPtr.Zero Then
            Dim ts2 As Int32

            ' The SSL_get_error code is returned instead of SSL_connect's result, so callers
            ' receive the error code directly when the context could not be created.
            ts2 = SSL_get_error(ssl_socket, bytesRead)
            Debug.WriteLine("errcode:" & ts2)
            Return ts2
        Else
            ' create an SSL struc for our connection
            ssl_socket = SSL_new(sslCtx)

            ' connect the SSL struct to our connection
            SSL_set_fd(ssl_socket, _mySocket.Handle)

            ' initiate SSL handshake
            Return SSL_connect(ssl_socket)
        End If
    End Function
    Public Sub Write(ByVal data() As Byte, ByVal startindex As Int32, ByVal datalenth As Int32)
        ' Skip and Take copy the requested slice, so SSL_write starts at index 0 of the copy. For
        ' example, startindex 4 and datalenth 10 send data(4) through data(13).
        SSL_write(ssl_socket, data.Skip(startindex).Take(datalenth).ToArray(), datalenth)
    End Sub
    Public Sub BeginRead(ByVal data() As Byte, ByVal start As Int32, ByVal datalength As Int32, ByVal callbacksub As AsyncCallback, ByVal state As Object)
        _data = data
        ' The delegate runs asynchronously. The caller's state object is not forwarded, because
        ' Nothing is passed as AsyncState. The callback gets the IAsyncResult that EndRead
        ' expects.
        readDel.BeginInvoke(Me, callbacksub, Nothing)
    End Sub
    Private Function callbacksub(ByVal ar As IAsyncResult) As IAsyncResult
        Return ar
    End Function
    Public Function EndRead(ByVal ar As IAsyncResult) As Byte()
        ' EndInvoke blocks until readdata finishes and rethrows any exception it raised. The
        ' returned bytes replace the caller's buffer reference.
        _data = readDel.EndInvoke(ar)
        Return _data
    End Function
End Class
