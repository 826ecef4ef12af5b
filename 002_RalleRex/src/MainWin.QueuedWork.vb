Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    Private Const EM_SETPARAFORMAT As Integer = &H447
    Private Const PFM_LINESPACING As Integer = &H100
    Private Const EM_SETMARGINS As Integer = &HD3
    Private Const EC_LEFTMARGIN As Integer = &H1
    Private Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private newrichheight As Integer
    Private startpath As String = Application.StartupPath

    ''' <summary>
    ''' Form1_Load queues the update check on a pool thread under this name. The check and its
    ''' prompt run on the window's thread, as tryconnecteterm does: two threads must not drive the
    ''' display at once.
    ''' </summary>
    Private Sub CheckVer(ByVal state As Object)
        Me.Invoke(New MethodInvoker(AddressOf checkversion))
    End Sub

    ''' <summary>
    ''' Connects the default profile (DEFAULT 1) at start, as 连接默认配置 does. Queued from Form1_Load:
    ''' the work waits for the window's thread, so the profiles have been read by then.
    ''' </summary>
    Private Sub tryconnecteterm(ByVal state As Object)
        Me.Invoke(New MethodInvoker(
            Sub()
                For i As Integer = 0 To UBound(_etermconfig)
                    If _etermconfig(i, 0) = "" Then Exit For
                    If Val(_etermconfig(i, 8)) = 1 Then
                        showprocess(5, ProgressBar2)
                        connectdefault()
                        Exit For
                    End If
                Next
            End Sub))
    End Sub

    ''' <summary>
    ''' Shows the page in the browser tab; runs on a pool thread, so the navigation goes to the UI
    ''' thread through webnav.
    ''' </summary>
    Private Sub showlogo(ByVal url As Object)
        Try
            Me.Invoke(New webnavCallBack(AddressOf webnav), New Object() {CStr(url)})
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
    End Sub

    Private Sub abToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles abToolStripMenuItem.Click
        showlogo(exepath & "logo.html")
        TabControl1.SelectedTab = TabPage2
    End Sub

    Private Sub ccToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ccToolStripMenuItem.Click
        Cctool.Show()
        Cctool.Focus()
    End Sub

    Private catchstarting As Boolean

    ''' <summary>
    ''' Starts the cabin-catching tasks of _eterm_catchcabin (added in Cctool or loaded by GetTaskInfo):
    ''' a waiting task (state 0) whose start time has come runs as a Catchcabin on its profile's
    ''' connection once that is signed in. One start at a time, on a pool thread, as the task's first
    ''' query waits for its reply.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        If catchstarting Then Exit Sub
        Try
            For i As Integer = 0 To UBound(_eterm_catchcabin)
                If _eterm_catchcabin(i, 0) = "" Then Exit For
                Dim conn As Socket = Socket.allsocket(_eterm_catchcabin(i, 16))
                If _eterm_catchcabin(i, 12) = "0" AndAlso conn IsNot Nothing AndAlso conn._etermconn AndAlso Not Catchcabin.alltask.ContainsKey(_eterm_catchcabin(i, 0)) AndAlso Now >= CDate(_eterm_catchcabin(i, 1)) Then
                    catchstarting = True
                    Threading.ThreadPool.QueueUserWorkItem(AddressOf startcatch, New Object() {conn, i})
                    Exit For
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
    End Sub

    Private Sub startcatch(ByVal state As Object)
        Dim i As Integer = state(1)
        Try
            Dim task As New Catchcabin(state(0), _eterm_catchcabin(i, 0), _eterm_catchcabin(i, 1), _eterm_catchcabin(i, 2), _eterm_catchcabin(i, 3), _eterm_catchcabin(i, 4), _eterm_catchcabin(i, 5), _eterm_catchcabin(i, 6), _eterm_catchcabin(i, 7), _eterm_catchcabin(i, 8), _eterm_catchcabin(i, 9), _eterm_catchcabin(i, 10), _eterm_catchcabin(i, 16), _eterm_catchcabin(i, 12), _eterm_catchcabin(i, 13), _eterm_catchcabin(i, 14), _eterm_catchcabin(i, 15))
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
        catchstarting = False
    End Sub

    ''' <summary>
    ''' Shows the hint list under the caret with the examples for the command just typed. s is the
    ''' entry of lists that TextChanged found ("AV H/", "SSR:FOID"...); GetListItem knows the
    ''' commands without blanks, colons and slashes. The first example is selected, so that Tab
    ''' takes it; the length is kept for TextChanged, which shows the list again once the word is
    ''' shorter.
    ''' </summary>
    Private Sub showtip(ByVal s As String)
        ListBox1.Items.Clear()
        GetListItem(Replace(Replace(Replace(s, " ", ""), ":", ""), "/", ""))
        If ListBox1.Items.Count = 0 Then
            ListBox1.Visible = False
            Exit Sub
        End If
        nowshowlen = s.Length
        Dim caret As Point = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.SelectionStart)
        ListBox1.Location = New Point(RichtextboxEx1.Left + caret.X, RichtextboxEx1.Top + caret.Y + RichtextboxEx1.Font.Height)
        ListBox1.SelectedIndex = 0
        ' A list is window-coloured on Windows; Mono's takes the black of the panel it sits in, and
        ' DrawItem writes the examples in black.
        ListBox1.BackColor = SystemColors.Window
        ListBox1.Visible = True
        ListBox1.BringToFront()
        RichtextboxEx1.Focus()
    End Sub

    ''' <summary>
    ''' Shows a receipt or itinerary in the right column. The XML names its stylesheet (INV.xsl,
    ''' STD\ItinBSPCHS.xsl ...) relative to the program's folder, so it is shown from a file there.
    ''' </summary>
    Public Sub showrightcol(ByVal content As String)
        Dim xmlfile As String = startpath & "\xcd.xml"
        My.Computer.FileSystem.WriteAllText(xmlfile, content, False, System.Text.Encoding.GetEncoding(936))
        WebBrowser3.Navigate(xmlfile)
    End Sub

    ''' <summary>
    ''' Prints a receipt's fixed-layout text on the printer and paper of the print settings
    ''' (3in1.ini [PRINTER] / [PAPER]), moved by the left and top blanks (millimetres).
    ''' </summary>
    Public Sub Printxcd(ByVal content As String)
        nowreceiptdata = content
        If def_printer <> "" Then PrintDocument1.PrinterSettings.PrinterName = def_printer
        For Each size As System.Drawing.Printing.PaperSize In PrintDocument1.PrinterSettings.PaperSizes
            If size.PaperName = paperformat Then
                PrintDocument1.DefaultPageSettings.PaperSize = size
                Exit For
            End If
        Next
        PrintDocument1.Print()
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        e.Graphics.PageUnit = GraphicsUnit.Millimeter
        e.Graphics.DrawString(nowreceiptdata, New Font(nowfont, 10), Brushes.Black, CSng(Val(leftblank)), CSng(Val(topblank)))
    End Sub

    ''' <summary>
    ''' Empties the header and footer that the browser prints on each page of an itinerary.
    ''' </summary>
    Private Sub SetIEHeaderFooter()
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\PageSetup")
            key.SetValue("header", "")
            key.SetValue("footer", "")
        End Using
    End Sub

    ''' <summary>
    ''' Queued from a pool thread with a WBA: the browser navigates on the form's thread.
    ''' </summary>
    Private Sub LoadWebProc(ByVal state As Object)
        Me.Invoke(New showwebwinaCallBack(AddressOf showwebwina), state)
    End Sub

    Private Sub openurlcq(ByVal state As Object)
        LoadWebProc(state)
    End Sub

    ''' <summary>
    ''' Queued by showtooltip_efly with the clicked "#ss:" text: the commission rate for the tip.
    ''' </summary>
    Private Sub GetFlightPrice(ByVal state As Object)
        GetEflyPolicy(CStr(state))
    End Sub

    ''' <summary>
    ''' Queued by showtooltip_efly with the clicked "#fd:" text: the airline site's fares for the tip
    ''' and the side panel. A failed service call leaves the tip as it is.
    ''' </summary>
    Private Sub GetOfficePrice(ByVal state As Object)
        Try
            GarmetoWeb(CStr(state))
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
    End Sub
End Class
