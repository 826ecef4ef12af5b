' Runs the main window: a rich text terminal view inside a scrolling panel, plus the menus, tool
' buttons and key handling around it. Form1_Load reads configuration, queues version and
' connection checks on the thread pool, and applies the stored font and window size. Key presses
' are matched against built-in keys and the `_shortcutkey` table, then sent on to command routines
' through showcmd. ContentsResized and SetRtbHeight share `nowp`, `needscrollscreen` and
' `newrichheight` to grow the box and keep the caret in view. Closing writes the invoice counter,
' the text as RTF and the window size back to ini files.
Imports System.Threading
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Collections
Imports System.Net
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports Microsoft.Win32


Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' CheckBox3 is shown on load, pinned near the bottom-right corner on every resize, and starts
    ''' checked when `_cmdtip` is "1".
    ''' </summary>
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Fills a PARAFORMAT2 and sends EM_SETPARAFORMAT to the control's handle, so it sets spacing
    ''' on the paragraphs the control applies it to. The argument is scaled by 30, so 10 sends 300.
    ''' Any failure, such as a handle that cannot be created, is swallowed.
    ''' </summary>
    Public Sub SetLineSpace(ByVal ctl As Control, ByVal dyLineSpacing As Integer)
        Dim pf As New PARAFORMAT2
        pf.cbSize = Marshal.SizeOf(pf)
        pf.bLineSpacingRule = 4 '设置11条  
        pf.dyLineSpacing = dyLineSpacing * 30
        ' Only PFM_LINESPACING is in the mask, so the control changes spacing and leaves the other
        ' paragraph fields alone.
        pf.dwMask = PFM_LINESPACING
        Try
            Dim RtfHandle As New HandleRef(ctl, ctl.Handle)
            SendMessage(RtfHandle, EM_SETPARAFORMAT, IntPtr.Zero, pf)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Sends EM_SETMARGINS with EC_LEFTMARGIN straight to the window handle; the returned code is
    ''' stored but not checked.
    ''' </summary>
    Private Sub SetLeftMargin(ByVal lhWnd As IntPtr, ByVal lMargin As Integer)
        Dim ErrCode As Integer
        '设置RichTextBox左边距
        ErrCode = SendMessageLong(lhWnd, EM_SETMARGINS, EC_LEFTMARGIN, lMargin)
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        ShortCut.ShowDialog()
    End Sub

    ''' <summary>
    ''' Writes `nowno` under INVOICENO/NOWNO in 3in1.ini and saves the text as
    ''' "&lt;Tabpage1Title&gt;.rtf" beside the executable. Any error is shown in a message box, and
    ''' the form still closes because Cancel is never set.
    ''' </summary>
    Private Sub MainWin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try


            Dim noinifile As New Cini(Application.StartupPath & "\3in1.ini")
            noinifile.WriteValue("INVOICENO", "NOWNO", nowno)
            RichtextboxEx1.SaveFile(Application.StartupPath & "\" & Tabpage1Title & ".rtf", RichTextBoxStreamType.RichText)
            ' The size is saved only in the Normal state, so maximized or minimized bounds never
            ' become the stored size that Form1_Load applies.
            If Me.WindowState = FormWindowState.Normal Then
                With New Cini(Application.StartupPath & "\font.ini")
                    .WriteValue("FONT", "WININIWIDTH", Me.Width)
                    .WriteValue("FONT", "WININIHEIGHT", Me.Height)
                End With
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Runs only when `needupdate` is set. It compares the server's version text with the local
    ''' executable's version as strings, and if the server's is greater and the user agrees, it
    ''' starts ClientAutoUpdate.exe and kills every process named "GarmeTo Client". All errors are
    ''' ignored.
    ''' </summary>
    Private Sub checkversion()
        Try
            If needupdate Then
                If Getpagehtml("http://" & updateserverurl & "/GarmeTo/pc/version.html").ToString > Getcurversion(startpath & "\GarmeTo Client.exe") Then
                    If MsgBox("发现新版本GarmeTo，是否现在更新?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Process.Start(startpath & "\ClientAutoUpdate.exe")
                        For Each killp As Process In Process.GetProcessesByName("GarmeTo Client")
                            killp.Kill()
                        Next
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns "" for an empty URL or one that CheckUrl rejects. Otherwise it issues a GET and
    ''' reads the whole body as UTF-8. Network errors are not caught here and reach the caller,
    ''' which is checkversion's Catch.
    ''' </summary>
    Public Function Getpagehtml(ByVal url)
        Dim html As String
        If url <> "" Then
            If CheckUrl(url) Then
                Dim uri As New Uri(url)
                Dim req As HttpWebRequest = WebRequest.Create(uri)
                req.Method = "GET"
                Dim res As HttpWebResponse = req.GetResponse()
                req.KeepAlive = False
                Dim sr As New StreamReader(res.GetResponseStream(), System.Text.Encoding.UTF8)
                html = sr.ReadToEnd()
                sr.Close()
                res.Close()
            Else
                html = ""
            End If
        Else
            html = ""
        End If

        Return html
    End Function

    Public Function CheckUrl(ByVal url As String) As Boolean
        Dim myReg As Regex = New Regex("^http(s)?:\/\/([\w-]+\.)+[\w-]+(\/[\w- .\/?%&=]*)?")
        Dim mc As Match = myReg.Match(url)
        CheckUrl = mc.Success
    End Function

    Public Sub insertlinktest()
        RichtextboxEx1.InsertLink("aaa", "bbb")
    End Sub
    ''' <summary>
    ''' Writes only the platform and the major version to debug output.
    ''' </summary>
    Sub getwinver()
        Dim Info As OperatingSystem = Environment.OSVersion

        Dim platform As PlatformID
        Dim major, minor As Integer
        platform = Info.Platform
        major = Info.Version.Major
        minor = Info.Version.Minor

        Debug.WriteLine(platform & " " & major)


    End Sub


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        get3in1info()
        getwinver()
        getreginfo2()
        allclass()
        ' CheckVer and tryconnecteterm run on pool threads while the rest of the load continues,
        ' so they can finish before or after the steps below.
        ThreadPool.QueueUserWorkItem(AddressOf CheckVer)
        ThreadPool.QueueUserWorkItem(AddressOf tryconnecteterm)
        ProgressBar2.Visible = False
        ProgressBar2.Value = 0
        CheckBox1.Visible = False
        CheckBox3.Visible = True
        If _cmdtip = "1" Then CheckBox3.Checked = True

        Button7.Visible = False
        ' The remaining count includes both ends, so nowno 100 and endno 150 show 51.
        Label3.Text = "当前报销凭证号:" & nowno & " 剩余:" & CDbl(endno) - CDbl(nowno) + 1
        RichtextboxEx1.BackColor = Color.Gray
        PanelEx1.BackColor = Color.Gray
        GetLocalIp()
        GetConfig()

        GetFont()
        getkeyfun()
        GetMyServerList()
        GetTaskInfo()
        GetIdInfo()
        InitDictinary()

        ToolStripButton1.Enabled = False
        Dim IntlastPos As Integer
        IntlastPos = InStrRev(Application.ExecutablePath, IO.Path.DirectorySeparatorChar)
        ' The trailing separator is kept, so "dir\app.exe" gives "dir\" and exepath & "logo.html"
        ' forms a full path.
        exepath = Strings.Left(Application.ExecutablePath, IntlastPos)
        SplitContainer1.SplitterDistance = 250
        ' An empty `_fontsize` falls back to 12 points; otherwise Val reads it, so "10.5" gives
        ' 10.5.
        If _fontsize = "" Then
            RichtextboxEx1.Font = New Font(nowfont, 12)
        Else
            RichtextboxEx1.Font = New Font(nowfont, CSng(Val(_fontsize)))
        End If

        ' The saved size is used only when both sides exceed 300, so missing or zero entries keep
        ' the designer size.
        If wininiwidth > 300 And wininiheight > 300 Then
            Me.Width = wininiwidth
            Me.Height = wininiheight
        End If
        RichtextboxEx1.LanguageOption = RichTextBoxLanguageOptions.UIFonts
        AddHandler RichtextboxEx1.LinkClicked, AddressOf linke
        ' `exepath` must already hold the folder with its trailing separator, because showlogo
        ' receives the joined path on another thread.
        ThreadPool.QueueUserWorkItem(AddressOf showlogo, exepath & "logo.html")

        ' The filter sees messages for the whole application and holds a reference to this form.
        ' The split button handler is then run once with the load arguments.
        Application.AddMessageFilter(New KeyFilter(Me))
        ToolStripSplitButton1_Click(sender, e)

    End Sub

    Public Sub webnav(ByVal ad As String)
        WebBrowser1.Navigate(ad)
    End Sub
    Public Sub showmsgbox(ByVal info As String)
        MsgBox(info)
    End Sub


    Private Sub MainWin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Lays controls out by fixed offsets from the form size. The rich text box is kept at least
    ''' 1500 wide, and SplitterDistance goes back to 250 on every resize.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        TabControl1.Width = Me.Width - 10
        TabControl1.Height = Me.Height - 120
        ListView1.Height = Me.Height - 350
        If RichtextboxEx1.Width < 1500 Then
            RichtextboxEx1.Width = 1500
        End If
        SplitContainer1.SplitterDistance = 250
        ProgressBar1.Top = Me.Height - 52


        ' Centers ProgressBar2 horizontally at y 150: a form 1000 wide and a bar 200 wide give x =
        ' 400.
        ProgressBar2.Location = New Point(Me.Width / 2 - ProgressBar2.Width / 2, 150)
        CheckBox2.Top = Me.Height - 52
        Label5.Top = Me.Height - 52
        Label6.Top = Me.Height - 52
        CheckBox3.Top = Me.Height - 55
        CheckBox3.Left = Me.Width - 100

        posint = 0
        If SplitContainerEx1.SplitterShouQi = False Then
            ' Unless the right pane is collapsed, it gets a quarter of the width: a form 1200 wide
            ' puts the splitter at 900.
            SplitContainerEx1.SplitterDistance = Me.Width * 0.75
            SplitContainerEx1.SplitterWidth = 6
        End If

    End Sub

    ''' <summary>
    ''' Measures the first character of `s` in `nowfont` at `_fontsize` with MeasureCharacterRanges.
    ''' The drawing goes onto a throwaway PictureBox's graphics. Two ranges are set up, characters 0
    ''' and 1, but only the first range's width is converted by pttopx and returned.
    ''' </summary>
    Public Function fontwidth(ByVal s As String) As Single
        Dim sf As StringFormat = New StringFormat()
        Dim gr As Graphics
        Dim df As Font
        Dim r As RectangleF
        Dim tRegion() As Region
        Dim measuredRect1, measuredRect2 As RectangleF

        Dim testPic As New PictureBox
        gr = testPic.CreateGraphics
        df = New Font(nowfont, _fontsize)
        gr.DrawString(s, df, Brushes.Black, 0, 0, sf)

        Dim strsize As SizeF = gr.MeasureString(s, df, 100, sf)
        gr.DrawRectangle(Pens.Red, 0, 0, strsize.Width, strsize.Height)
        Dim crarray(1) As CharacterRange
        crarray(0) = New CharacterRange(0, 1)
        crarray(1) = New CharacterRange(1, 1)

        sf.SetMeasurableCharacterRanges(crarray)

        r = New RectangleF(0, 0, 500, 100)

        tRegion = gr.MeasureCharacterRanges(s, df, r, sf)
        measuredRect1 = tRegion(0).GetBounds(gr)
        gr.DrawRectangle(Pens.Yellow, System.Drawing.Rectangle.Round(measuredRect1))

        measuredRect2 = tRegion(1).GetBounds(gr)
        gr.DrawRectangle(Pens.Blue, System.Drawing.Rectangle.Round(measuredRect2))

        df.Dispose()
        gr.Dispose()
        Return pttopx(measuredRect1.Width)
    End Function
    ''' <summary>
    ''' Listed widths map through the fixed table, and anything else is multiplied by 1.35. For
    ''' example, 12 gives 16 and 40 gives 54. The Case values match a Single exactly, so 12.25
    ''' misses the table and gives 16.5375.
    ''' </summary>
    Private Function pttopx(ByVal pt As Single) As Single
        Select Case pt
            Case 7
                Return 9
            Case 7.5
                Return 10
            Case 8
                Return 11
            Case 9
                Return 12
            Case 10
                Return 13
            Case 10.5
                Return 14
            Case 11
                Return 15
            Case 12
                Return 16
            Case 13
                Return 17
            Case 13.5
                Return 18
            Case 14
                Return 19
            Case 14.5
                Return 20
            Case 15
                Return 21
            Case 16
                Return 22
            Case 17
                Return 23
            Case 18
                Return 24
            Case 19
                Return 25
            Case 20
                Return 26
            Case 21
                Return 28
            Case 22
                Return 29
            Case 23
                Return 30
            Case 24
                Return 32
            Case 25
                Return 33
            Case 26
                Return 35
            Case 27
                Return 36
            Case 28
                Return 37
            Case 29
                Return 38
            Case 30
                Return 40
            Case 31
                Return 41
            Case 32
                Return 42
            Case 33
                Return 43
            Case 34
                Return 45
            Case 35
                Return 46
            Case 36
                Return 48
            Case Else
                Return pt * 1.35
        End Select
    End Function

    ''' <summary>
    ''' Acts only when `startsocket` exists and reports `_etermconn`; any error goes to debug
    ''' output.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Try
            If startsocket IsNot Nothing Then
                If startsocket._etermconn Then
                    ' Every task is disposed before client_close runs. The loop stops as soon as
                    ' alltask is empty; it runs over a copy, as Dispose removes the task from alltask.
                    For Each catchtask As DictionaryEntry In New Hashtable(Catchcabin.alltask)
                        CType(catchtask.Value, Catchcabin).Dispose()
                        If Catchcabin.alltask.Count = 0 Then
                            Exit For
                        End If
                    Next

                    startsocket.client_close(False)

                End If
            End If

        Catch ex As Exception
            Debug.WriteLine(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub RichtextboxEx1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichtextboxEx1.Click

    End Sub
    ''' <summary>
    ''' Stores the new content height first, because SetRtbHeight reads `newrichheight` rather than
    ''' the event arguments.
    ''' </summary>
    Private Sub RichtextboxEx1_ContentsResized(ByVal sender As Object, ByVal e As System.Windows.Forms.ContentsResizedEventArgs) Handles RichtextboxEx1.ContentsResized
        newrichheight = e.NewRectangle.Height
        SetRtbHeight()
    End Sub
    ''' <summary>
    ''' Grows the box to its content inside PanelEx1 and decides the panel scroll. The first time,
    ''' while `nowp.Y` is 0, it records the end-of-text position and scrolls there. Later it flags a
    ''' scroll when the caret falls below the visible part of the panel. Content of 30000 or more
    ''' skips this and simply pins the panel to the bottom, and any exception also pins it there.
    ''' </summary>
    Private Sub SetRtbHeight()
        Try
            oldrectangle = newrichheight
            Debug.WriteLine("oldrectangle:" & oldrectangle)
            If newrichheight < 30000 Then

                Debug.WriteLine("rheight:" & RichtextboxEx1.Height)
                If RichtextboxEx1.Height < newrichheight Then
                    RichtextboxEx1.Height = newrichheight
                Else
                End If

                If nowp.Y = 0 Then
                    nowp = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.TextLength)
                    PanelEx1.VerticalScroll.Value = nowp.Y
                    needscrollscreen = True
                Else
                    If nowp.Y > PanelEx1.VerticalScroll.Maximum Then
                        Debug.Write("nowpflag:" & nowp.Y)
                        PanelEx1.VerticalScroll.Value = PanelEx1.VerticalScroll.Maximum

                    Else

                        Debug.WriteLine("setrtbheight:" & PanelEx1.VerticalScroll.Value)
                        Debug.WriteLine(nowp.Y)
                        Debug.WriteLine(PanelEx1.Height)
                        ' A caret at 0 is treated as the end of the text, so the visibility test
                        ' measures the last character.
                        If RichtextboxEx1.SelectionStart = 0 Then RichtextboxEx1.SelectionStart = RichtextboxEx1.TextLength
                        Dim nowposition As Point = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.SelectionStart)
                        Debug.WriteLine(nowposition.Y)

                        ' Example: caret y 900, scroll 500, panel 400 and margin 20 gives 400 >
                        ' 380, so a scroll is flagged.
                        If nowposition.Y - PanelEx1.VerticalScroll.Value > PanelEx1.Height - PanelEx1.AutoScrollMargin.Height Then
                            needscrollscreen = True
                        End If

                        If needscrollscreen Then
                            If PanelEx1.VerticalScroll.Value < nowp.Y Then
                                PanelEx1.VerticalScroll.Value = nowp.Y + 8
                            Else
                                PanelEx1.VerticalScroll.Value = PanelEx1.VerticalScroll.Maximum
                            End If

                        End If
                    End If
                    ' Adds the panel's viewport, less margin, one font line and a scrollbar
                    ' height, plus 3. With content 600, panel 400, margin 20, font 16 and
                    ' scrollbar 17 this gives 950.
                    RichtextboxEx1.Height = newrichheight + PanelEx1.Height - PanelEx1.AutoScrollMargin.Height - RichtextboxEx1.Font.Height - SystemInformation.HorizontalScrollBarHeight + 3
                End If
            Else
                RichtextboxEx1.Height = newrichheight
                PanelEx1.VerticalScroll.Value = PanelEx1.VerticalScroll.Maximum
            End If


            oldrectangle = RichtextboxEx1.Height
        Catch ex As Exception
            PanelEx1.VerticalScroll.Value = PanelEx1.VerticalScroll.Maximum
        End Try
    End Sub

    ''' <summary>
    ''' Sends the text between the last TrgCode before the selection end and that end. With text
    ''' "ab&gt;cd", TrgCode "&gt;" and the end at 5, InStrRev gives 3 and Mid gives "cd". When no
    ''' TrgCode is found, everything up to the end is sent.
    ''' </summary>
    Private Sub RichtextboxEx1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichtextboxEx1.DoubleClick
        If startsocket IsNot Nothing AndAlso startsocket._etermconn Then
            Dim pos As Integer
            Dim lastpos As Integer
            Dim linestring As String
            pos = RichtextboxEx1.SelectionStart + RichtextboxEx1.SelectionLength
            lastpos = InStrRev(RichtextboxEx1.Text, TrgCode, pos)
            linestring = Mid(RichtextboxEx1.Text, lastpos + 1, pos - lastpos)

            startsocket.sendcmd(linestring, 0)
        End If


    End Sub

    Private Sub RichtextboxEx1_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichtextboxEx1.FontChanged
        ' Resizes the box to the y of the last character plus one line at the new font height.
        RichtextboxEx1.Height = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.TextLength).Y + RichtextboxEx1.Font.Height
    End Sub
    ''' <summary>
    ''' Builds the key as text in CTRL+, SHIFT+, ALT+ order followed by the numeric key code, so
    ''' Ctrl+Shift+C gives "CTRL+SHIFT+67". Clearing `needscrollscreen` here lets SetRtbHeight
    ''' scroll only when the caret leaves view.
    ''' </summary>
    Private Sub RichtextboxEx1_KeyDown(ByVal sender As [Object], ByVal e As System.Windows.Forms.KeyEventArgs) Handles RichtextboxEx1.KeyDown

        Dim t As String = ""
        Debug.WriteLine("keydown")
        needscrollscreen = False
        If e.Control Then t = t & "CTRL+"
        If e.Shift Then t = t & "SHIFT+"
        If e.Alt Then t = t & "ALT+"
        t = t & e.KeyCode
        Debug.WriteLine(t)
        ' A pending font change is applied on the first plain key that is not an arrow, Esc or
        ' Backspace, so the new text uses `nowfont`.
        If needChangefont And InStr(t, "CTRL", CompareMethod.Text) = 0 And InStr(t, "SHIFT", CompareMethod.Text) = 0 And InStr(t, "ALT", CompareMethod.Text) = 0 And e.KeyCode <> Keys.Left And e.KeyCode <> Keys.Up And e.KeyCode <> Keys.Right And e.KeyCode <> Keys.Down And e.KeyCode <> Keys.Escape And e.KeyCode <> Keys.Back Then
            RichtextboxEx1.SelectionFont = New Font(nowfont, _fontsize)
            needChangefont = False
        End If
        ' Rows are read until the first one with an empty key column. The built-in copy, cut,
        ' paste, paging and Insert checks sit inside the loop, so they run only when at least one
        ' row is filled, and they are tested before the table.
        For i As Integer = 0 To UBound(_shortcutkey)

            If _shortcutkey(i, 2) = "" Then
                Exit For
            End If
            Dim s As String = ""
            If _shortcutkey(i, 0) = "CTRL" Then s = s & "CTRL+"
            If _shortcutkey(i, 1) = "ALT" Then s = s & "ALT+"
            If _shortcutkey(i, 1) = "SHIFT" Then s = s & "SHIFT+"


            If e.Control And (e.KeyCode = Keys.NumPad3 Or e.KeyCode = Keys.C) Then
                RTCopy()
                e.Handled = True
                Exit For
            End If
            If e.Control And (e.KeyCode = Keys.F9 Or e.KeyCode = Keys.X) Then
                RTCut()
                e.Handled = True
                Exit For
            End If
            If e.Control And (e.KeyCode = Keys.F7 Or e.KeyCode = Keys.V) Then
                RTPaste()
                e.Handled = True
                Exit For
            End If
            If e.KeyCode = Keys.PageUp Then
                pageup(sender, e)
                e.Handled = True

                Exit For
            End If

            If e.KeyCode = Keys.PageDown Then
                pagedown(sender, e)
                e.Handled = True
                Exit For
            End If
            If e.KeyCode = Keys.Insert Then
                overwriteMode = Not overwriteMode
                e.Handled = True
                Exit For
            End If

            ' The key text is built as CTRL+, then ALT+ or SHIFT+. A row ("", "ALT", "112",
            ' "[TRAN]") therefore matches "ALT+112", which is Alt+F1.
            s = s & _shortcutkey(i, 2)
            If t = s Then
                showcmd(_shortcutkey(i, 3), sender, e)
                e.Handled = True
                Exit For
            End If
        Next

        If t = "CTRL+50" Then e.Handled = True '” @ ”禁止输入@符号
        If t = "CTRL+82" Then e.Handled = True ' ”ctrl+R” 禁止输入R
        If t = "CTRL+69" Then e.Handled = True ' ”ctrl+E” 禁止输入e

    End Sub


    ''' <summary>
    ''' Bracketed tokens call fixed routines; for example, "[REFUNDR]" calls refund("r"). Any other
    ''' string is passed to show_othercmd after the current font is applied to the selection, and
    ''' when nothing is selected, one character is selected first.
    ''' </summary>
    Private Sub showcmd(ByVal cmdstring As String, ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If cmdstring = "[CLR]" Then
            crlfun()
            Exit Sub
        End If
        If cmdstring = "[SOE]" Then
            ins_pause()
            Exit Sub
        End If
        If cmdstring = "[TRAN]" Then
            Debug.WriteLine("transmit")
            transmit()
            Exit Sub
        End If
        If cmdstring = "[LASTCMD]" Then
            leftfun(sender, e)
            Exit Sub
        End If
        If cmdstring = "[NEXTCMD]" Then
            rightfun(sender, e)
            Exit Sub
        End If
        If cmdstring = "[DELCURLINE]" Then
            del_line()
            Exit Sub
        End If
        If cmdstring = "[TIMEADD_REQ]" Then

            add_time()
            Exit Sub
        End If
        If cmdstring = "[REFUNDI]" Then
            refund("i")
            Exit Sub
        End If
        If cmdstring = "[REFUNDR]" Then
            refund("r")
            Exit Sub
        End If
        If cmdstring = "[REFUNDE]" Then
            refund("e")
            Exit Sub
        End If
        If RichtextboxEx1.SelectionLength = 0 Then RichtextboxEx1.SelectionLength = 1
        RichtextboxEx1.SelectionFont = New Font(nowfont, _fontsize)
        show_othercmd(cmdstring)
    End Sub


End Class
