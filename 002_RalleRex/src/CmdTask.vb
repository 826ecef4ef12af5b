' Runs a list of commands over a Socket one at a time: it sends each one, then polls until
' something sets tempstr non-empty or about a minute passes on the one-second timer. The
' constructor does the whole run on the calling thread and blocks it. It registers the task in the
' shared Alltasks table, sends "i", walks the list and stops early once allowexec is cleared or
' the connection is gone. It then disposes the task and passes the last tempstr to the main
' window. ContinueTask reruns the list starting at tempi.
Imports System.Timers

Public Class CmdTask
    Implements IDisposable
    ''' <summary>
    ''' Keyed by GetHashCode, so Hashtable.Add throws if two live tasks share a hash code.
    ''' </summary>
    Public Shared Alltasks As New Hashtable
    Private WithEvents taskTimer As New System.Timers.Timer
    Public allowexec As Boolean
    Private bindconfig As Socket
    Private nowtp As TabPage
    Public tempstr As String = ""
    ''' <summary>
    ''' Counts whole seconds, because the Elapsed handler adds one every 1000 ms.
    ''' </summary>
    Private timesum As Int32
    Public tempi As Integer
    Private _cmdlist As String()

    Public Sub New(ByVal _bindconfig As Socket, ByVal cmdlist As String(), ByVal tp As TabPage, ByVal _mainwin As MainWin)
        allowexec = True
        bindconfig = _bindconfig
        nowtp = tp
        _cmdlist = cmdlist
        Me.taskTimer.Enabled = True
        Me.taskTimer.Interval = 1000
        Alltasks.Add(Me.GetHashCode, Me)
        bindconfig.sendcmd("i", Me)
        System.Threading.Thread.Sleep(500)
        For i As Integer = 0 To cmdlist.Count - 1
            If Trim(cmdlist(i)) <> "" Then
                timesum = 0
                tempstr = ""
                tempi = i
                Me.Executecmd(cmdlist(i))
                ' An empty reply ends the wait once timesum passes 60. A tick count of 61 means
                ' about 61 seconds have gone by.
                Do While tempstr = "" And timesum <= 60
                    System.Threading.Thread.Sleep(50)
                Loop
                If allowexec = False Or bindconfig Is Nothing Then
                    Exit For
                End If
            End If
        Next
        ' A finished task leaves Alltasks, so that 停止任务 (which stops the first entry) finds the
        ' running one.
        Me.Dispose()
        ' Invoke runs recoverbut on the window's thread and waits for it to return before the
        ' constructor finishes.
        _mainwin.Invoke(New MainWin.recoverbutCallBack(AddressOf _mainwin.recoverbut), tempstr)
    End Sub
    Public Sub Executecmd(ByVal cmdstr As String)
        bindconfig.sendcmd(cmdstr, Me)
    End Sub


    Private Sub taskTimer_tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles taskTimer.Elapsed
        ' Elapsed fires on a thread-pool thread, so this runs alongside the polling loop.
        timesum = timesum + 1
    End Sub

    Public Sub ContinueTask()
        ' Resumes at tempi, so the command that was pending is sent again. The timer that the
        ' constructor's Dispose stopped runs again for the wait, and stops at the end.
        taskTimer.Enabled = True
        For i As Integer = tempi To _cmdlist.Count - 1
            If Trim(_cmdlist(i)) <> "" Then
                timesum = 0
                tempstr = ""
                tempi = i
                Me.Executecmd(_cmdlist(i))
                Do While tempstr = "" And timesum <= 60
                    System.Threading.Thread.Sleep(50)
                Loop
                If allowexec = False Then
                    Exit For
                End If
            End If
        Next
        taskTimer.Enabled = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        taskTimer.Enabled = False
        Alltasks.Remove(Me.GetHashCode)
        GC.SuppressFinalize(Me)
    End Sub

   
End Class
