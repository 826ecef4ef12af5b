' Edits connection profiles kept both in the shared two-dimensional _etermconfig table and as
' sections of config.ini, and edits printer, invoice-number and invoice-display settings kept in
' shared fields and 3in1.ini. Loading builds the list columns, fills one row per filled table row,
' then copies the printer settings into their controls. Double-click or Button4 loads a row into
' the detail tab in edit mode, while Button1 or selecting that tab resets it to add mode. Button3
' saves in whichever mode Button3's own caption names, writing the ini section and the matching
' table row together. config.ini goes through DES.DecryptFile before Cini opens it and through
' DES.EncryptFile afterward.
Imports RalleRex.Cini
Imports RalleRex.ND
Imports System.IO
Imports System.Drawing.Printing

Public Class SystemSetup
    ''' <summary>
    ''' Takes the name in column 0 of the first selected row as the key that showcondetail searches
    ''' for.
    ''' </summary>
    Private Sub ConfigView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfigView1.DoubleClick
        Dim config As String
        config = ConfigView1.SelectedItems(0).Text
        showcondetail(config)
    End Sub

    ''' <summary>
    ''' iniconfig must run before showconfig, because showconfig adds subitems in the column order
    ''' iniconfig creates.
    ''' </summary>
    Private Sub systemsetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TabControl1.SelectedTab = TabControl1.TabPages(0)
        iniconfig()
        showconfig()
        getall3in1setting()
    End Sub
    ''' <summary>
    ''' Starts with clearconfig, whose Clear removes columns as well as items, so repeated calls
    ''' from the tab click and delete handlers do not duplicate columns. The columns are name,
    ''' username, auth mode, server IP, secure, port and default, which is the order showconfig adds
    ''' subitems in. Columns without an explicit width keep the ListView default.
    ''' </summary>
    Private Sub iniconfig()
        clearconfig()
        ConfigView1.View = View.Details

        ConfigView1.FullRowSelect = True
        ConfigView1.Columns.Add("配置名") '增加列
        ConfigView1.Columns(0).Width = 70 '设置列宽

        ConfigView1.Columns.Add("用户名")

        ConfigView1.Columns.Add("认证模式")

        ConfigView1.Columns.Add("服务器IP")
        ConfigView1.Columns(3).Width = 110

        ConfigView1.Columns.Add("安全传输")

        ConfigView1.Columns.Add("端口")
        ConfigView1.Columns(5).Width = 40

        ConfigView1.Columns.Add("默认")
        ConfigView1.Columns(6).Width = 40
    End Sub
    ''' <summary>
    ''' Walks _etermconfig from row 0 and stops at the first row with an empty name, so only a
    ''' contiguous block of filled rows from the top is shown. Columns are 0 name, 1 server IP, 2
    ''' port, 3 auth flag, 4 username, 5 password, 6 secure, 7 BAK, 8 default, 9 bind IP, 10
    ''' remember password, as Button3_Click writes them.
    ''' </summary>
    Private Sub showconfig(Optional ByVal itemsel As String = "")
        Dim NewItem As ListViewItem = Nothing 'Declare a ListViewItem
        Dim selindex As Integer = 0
        '现有方案
        For i As Integer = 0 To UBound(_etermconfig, 1)
            If _etermconfig(i, 0) = "" Then  '查看是否有内容
                Exit Sub    '没有内容则退出
            End If
            If _etermconfig(i, 0) = itemsel Then
                selindex = i
            End If
            '开始填充数据
            NewItem = ConfigView1.Items.Add(_etermconfig(i, 0))
            NewItem.SubItems.Add(_etermconfig(i, 4))
            ' Only 0 in column 3 means address authentication; any other value, such as the 1
            ' Button3 stores, shows password authentication.
            If _etermconfig(i, 3) = 0 Then
                NewItem.SubItems.Add("地址")
            Else
                NewItem.SubItems.Add("密码")
            End If
            NewItem.SubItems.Add(_etermconfig(i, 1))
            ' Val gives 0 for empty or non-numeric text, so such a secure flag shows as no.
            If Val(_etermconfig(i, 6)) = 0 Then
                NewItem.SubItems.Add("否")
            Else
                NewItem.SubItems.Add("是")
            End If
            ' The port goes after the secure flag to match the column order.
            NewItem.SubItems.Add(_etermconfig(i, 2))
            If Val(_etermconfig(i, 8)) = 0 Then
                NewItem.SubItems.Add("否")
            Else
                NewItem.SubItems.Add("是")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Because Clear drops the columns, every caller must follow it with the column setup in
    ''' iniconfig.
    ''' </summary>
    Private Sub clearconfig()
        ConfigView1.Clear()
    End Sub

    ''' <summary>
    ''' Whichever branch runs, clearcondetail afterwards forces password mode, so the form always
    ''' ends in add mode with password fields enabled.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TabControl1.SelectedTab = TabControl1.TabPages(1)
        Button3.Text = "新增"
        If rzmodetxt.Text = "地址认证" Then
            usernametxt.BackColor = Color.Gray
            passwordtxt.BackColor = Color.Gray
            bindiptxt.BackColor = Color.White
            usernametxt.Enabled = False
            passwordtxt.Enabled = False
            bindiptxt.Enabled = True
        Else
            usernametxt.BackColor = Color.White
            passwordtxt.BackColor = Color.White
            bindiptxt.BackColor = Color.Gray
            usernametxt.Enabled = True
            passwordtxt.Enabled = True
            bindiptxt.Enabled = False
        End If
        Call clearcondetail()
    End Sub
    ''' <summary>
    ''' Defaults for a new profile: password auth, port 350, remember password on, not secure, not
    ''' default. The name field is unlocked and Button3 set to add here; showcondetail locks it for
    ''' editing.
    ''' </summary>
    Private Sub clearcondetail()
        Button3.Text = "新增"
        usernametxt.BackColor = Color.White
        passwordtxt.BackColor = Color.White
        bindiptxt.BackColor = Color.Gray
        usernametxt.Enabled = True
        passwordtxt.Enabled = True
        bindiptxt.Enabled = False
        confignametxt.Enabled = True
        confignametxt.Text = ""
        confignametxt.BackColor = Color.White
        usernametxt.Text = ""
        passwordtxt.Text = ""
        remberpasstxt.Checked = True
        rzmodetxt.Text = "密码认证"
        securitytxt.Checked = False
        serveriptxt.Text = ""
        porttxt.Text = "350"
        bindiptxt.Text = ""
        baktxt.Text = ""
        defaulttxt.Checked = False
    End Sub
    ''' <summary>
    ''' Same lookup as the double-click handler, but shows a message instead when nothing is
    ''' selected.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If ConfigView1.SelectedItems.Count > 0 Then
            Dim config As String
            config = ConfigView1.SelectedItems(0).Text
            showcondetail(config)
        Else
            MsgBox("请至少选择一项!")
        End If
    End Sub
    ''' <summary>
    ''' Searches rows in order up to the first empty name. When no row matches, the fields keep
    ''' their previous values, yet the caption still switches to edit and the detail tab is shown.
    ''' Locking the name box keeps the name fixed, so Button3's edit branch finds the same row
    ''' again.
    ''' </summary>
    Private Sub showcondetail(ByVal nowconfig As String)
        For i As Integer = 0 To UBound(_etermconfig, 1)
            If _etermconfig(i, 0) = "" Then
                Exit For
            End If
            If nowconfig = _etermconfig(i, 0) Then
                confignametxt.Text = _etermconfig(i, 0)
                confignametxt.BackColor = Color.Gray
                confignametxt.Enabled = False
                serveriptxt.Text = _etermconfig(i, 1)
                ' Address mode shows bind IP from column 9 and blanks username and password; any
                ' other value shows columns 4 and 5 and disables bind IP.
                If Val(_etermconfig(i, 3)) = 0 Then
                    rzmodetxt.Text = "地址认证"
                    bindiptxt.Enabled = True
                    bindiptxt.Text = _etermconfig(i, 9)
                    bindiptxt.BackColor = Color.White
                    usernametxt.Text = ""
                    passwordtxt.Text = ""
                    usernametxt.Enabled = False
                    usernametxt.BackColor = Color.Gray
                    passwordtxt.Enabled = False
                    passwordtxt.BackColor = Color.Gray

                Else
                    rzmodetxt.Text = "密码认证"
                    usernametxt.Text = _etermconfig(i, 4)
                    passwordtxt.Text = _etermconfig(i, 5)
                    usernametxt.Enabled = True
                    usernametxt.BackColor = Color.White
                    passwordtxt.Enabled = True
                    passwordtxt.BackColor = Color.White
                    bindiptxt.Enabled = False
                    bindiptxt.BackColor = Color.Gray

                End If
                If Val(_etermconfig(i, 6)) = 0 Then
                    securitytxt.Checked = False
                Else
                    securitytxt.Checked = True
                End If
                ' After the secure flag, whose change resets the port.
                porttxt.Text = _etermconfig(i, 2)
                baktxt.Text = _etermconfig(i, 7)
                If Val(_etermconfig(i, 8)) = 0 Then
                    defaulttxt.Checked = False
                Else
                    defaulttxt.Checked = True

                End If
                ' Only exactly 1 in column 10 ticks remember password; 0, empty or any other value
                ' leaves it clear.
                If Val(_etermconfig(i, 10)) = 1 Then
                    remberpasstxt.Checked = True
                Else
                    remberpasstxt.Checked = False
                End If
                Exit For
            End If
        Next
        ' Set whether or not a row matched; Button3_Click treats any caption other than the add
        ' text as edit.
        Button3.Text = "修改"
        TabControl1.SelectedTab = TabControl1.TabPages(1)
    End Sub

    ''' <summary>
    ''' Rejects a blank or all-space name, then opens config.ini through Cini and writes every field
    ''' into the section named by the trimmed config name, and mirrors them into the table row. The
    ''' early exits in the add branch each call EncryptFile before leaving, so every path that
    ''' passes the decrypt step also reaches an encrypt call.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Trim(confignametxt.Text) = "" Then
            MsgBox("配置名不能为空!")
            Exit Sub
        End If
        Dim configini As Cini
        Dim des As New DES()
        Dim fi As FileInfo = New FileInfo(Application.StartupPath & "\config.ini")
        ' Decryption runs only when the file exists, while the encrypt call at the end runs either
        ' way.
        If fi.Exists = True Then
            des.DecryptFile(Application.StartupPath & "\config.ini")
        End If
        configini = New Cini(Application.StartupPath & "\config.ini")
        ' The caption is the mode switch: clearcondetail and Button1 set the add text, and
        ' showcondetail sets the edit text.
        If Button3.Text = "新增" Then

            Try
                Dim position As Integer = 0
                ' After this loop, position is the count of filled rows, which is the first free
                ' slot. A name already in use is rejected. If every row is taken, position is
                ' UBound+1, and the failure is reported before anything is written.
                For i As Integer = 0 To UBound(_etermconfig, 1)
                    If _etermconfig(i, 0) = "" Then
                        Exit For
                    End If
                    If _etermconfig(i, 0) = Trim(confignametxt.Text) Then
                        MsgBox("已存在此配置名," & Trim(confignametxt.Text) & "!")
                        des.EncryptFile(Application.StartupPath & "\config.ini")
                        Exit Sub
                    End If
                    position += 1
                Next
                If position > UBound(_etermconfig, 1) Then
                    MsgBox("添加失败!")
                    des.EncryptFile(Application.StartupPath & "\config.ini")
                    Exit Sub
                End If
                ' The section name and CONFIGNAME hold the same trimmed name. Username, password,
                ' BAK and bind IP go to the file as typed; the table row below stores trimmed
                ' username, password and BAK, and bind IP as typed.
                configini.WriteValue(Trim(confignametxt.Text), "CONFIGNAME", Trim(confignametxt.Text))
                configini.WriteValue(Trim(confignametxt.Text), "SERVER_IP", Trim(serveriptxt.Text))
                configini.WriteValue(Trim(confignametxt.Text), "PORT", Trim(porttxt.Text))
                If rzmodetxt.Text = "地址认证" Then
                    configini.WriteValue(Trim(confignametxt.Text), "ISPWD", "0")
                Else
                    configini.WriteValue(Trim(confignametxt.Text), "ISPWD", "1")
                End If
                configini.WriteValue(Trim(confignametxt.Text), "USERNAME", usernametxt.Text)
                configini.WriteValue(Trim(confignametxt.Text), "PASSWORD", passwordtxt.Text)
                If securitytxt.Checked = True Then
                    configini.WriteValue(Trim(confignametxt.Text), "SECURITY", "1")
                Else
                    configini.WriteValue(Trim(confignametxt.Text), "SECURITY", "0")
                End If
                configini.WriteValue(Trim(confignametxt.Text), "BAK", baktxt.Text)
                If defaulttxt.Checked = True Then
                    configini.WriteValue(Trim(confignametxt.Text), "DEFAULT", "1")
                Else
                    configini.WriteValue(Trim(confignametxt.Text), "DEFAULT", "0")

                End If
                configini.WriteValue(Trim(confignametxt.Text), "BINDIP", bindiptxt.Text)
                If remberpasstxt.Checked = True Then
                    ' REMEMBERPASS is passed as the integer 1 or 0, unlike the string flags
                    ' written above.
                    configini.WriteValue(Trim(confignametxt.Text), "REMEMBERPASS", 1)
                Else
                    configini.WriteValue(Trim(confignametxt.Text), "REMEMBERPASS", 0)
                End If
                ' Fills the free row found above with the same values, flags stored as 0 or 1, so
                ' showconfig can list the new profile without rereading the file.
                _etermconfig(position, 0) = Trim(confignametxt.Text)
                _etermconfig(position, 1) = Trim(serveriptxt.Text)
                _etermconfig(position, 2) = Trim(porttxt.Text)
                If rzmodetxt.Text = "地址认证" Then
                    _etermconfig(position, 3) = 0
                Else
                    _etermconfig(position, 3) = 1
                End If
                _etermconfig(position, 4) = Trim(usernametxt.Text)
                _etermconfig(position, 5) = Trim(passwordtxt.Text)
                If securitytxt.Checked = True Then
                    _etermconfig(position, 6) = 1
                Else
                    _etermconfig(position, 6) = 0
                End If
                _etermconfig(position, 7) = Trim(baktxt.Text)
                If defaulttxt.Checked = True Then
                    _etermconfig(position, 8) = 1
                Else
                    _etermconfig(position, 8) = 0
                End If
                _etermconfig(position, 9) = bindiptxt.Text
                If remberpasstxt.Checked = True Then
                    _etermconfig(position, 10) = 1
                Else
                    _etermconfig(position, 10) = 0
                End If

            Catch ex As Exception
                ' After this message the code still falls through to the final block, which
                ' encrypts the file and shows its own result.
                MsgBox("添加失败!")
            End Try
        Else
            Try
                ' position stays 0 when no row has this name. In edit mode the name box is locked,
                ' so it normally holds a name that showcondetail loaded from the table.
                Dim position As Integer = 0
                For i As Integer = 0 To UBound(_etermconfig, 1)
                    If _etermconfig(i, 0) = "" Then
                        Exit For
                    End If
                    If _etermconfig(i, 0) = Trim(confignametxt.Text) Then
                        position = i
                        Exit For
                    End If
                Next
                ' Writes the same keys in the same order as the add branch, to the section named
                ' by the config name.
                configini.WriteValue(Trim(confignametxt.Text), "CONFIGNAME", Trim(confignametxt.Text))
                configini.WriteValue(Trim(confignametxt.Text), "SERVER_IP", Trim(serveriptxt.Text))
                configini.WriteValue(Trim(confignametxt.Text), "PORT", Trim(porttxt.Text))
                If rzmodetxt.Text = "地址认证" Then
                    configini.WriteValue(Trim(confignametxt.Text), "ISPWD", "0")
                Else
                    configini.WriteValue(Trim(confignametxt.Text), "ISPWD", "1")
                End If
                configini.WriteValue(Trim(confignametxt.Text), "USERNAME", usernametxt.Text)
                configini.WriteValue(Trim(confignametxt.Text), "PASSWORD", passwordtxt.Text)
                If securitytxt.Checked = True Then
                    configini.WriteValue(Trim(confignametxt.Text), "SECURITY", "1")
                Else
                    configini.WriteValue(Trim(confignametxt.Text), "SECURITY", "0")
                End If
                configini.WriteValue(Trim(confignametxt.Text), "BAK", baktxt.Text)
                If defaulttxt.Checked = True Then
                    configini.WriteValue(Trim(confignametxt.Text), "DEFAULT", "1")
                Else
                    configini.WriteValue(Trim(confignametxt.Text), "DEFAULT", "0")

                End If
                configini.WriteValue(Trim(confignametxt.Text), "BINDIP", bindiptxt.Text)
                If remberpasstxt.Checked = True Then
                    configini.WriteValue(Trim(confignametxt.Text), "REMEMBERPASS", 1)
                Else
                    configini.WriteValue(Trim(confignametxt.Text), "REMEMBERPASS", 0)
                End If
                _etermconfig(position, 0) = Trim(confignametxt.Text)
                _etermconfig(position, 1) = Trim(serveriptxt.Text)
                _etermconfig(position, 2) = Trim(porttxt.Text)
                If rzmodetxt.Text = "地址认证" Then
                    _etermconfig(position, 3) = 0
                Else
                    _etermconfig(position, 3) = 1
                End If
                _etermconfig(position, 4) = Trim(usernametxt.Text)
                _etermconfig(position, 5) = Trim(passwordtxt.Text)
                If securitytxt.Checked = True Then
                    _etermconfig(position, 6) = 1
                Else
                    _etermconfig(position, 6) = 0
                End If
                _etermconfig(position, 7) = Trim(baktxt.Text)
                If defaulttxt.Checked = True Then
                    _etermconfig(position, 8) = 1
                Else
                    _etermconfig(position, 8) = 0
                End If
                _etermconfig(position, 9) = bindiptxt.Text
                If remberpasstxt.Checked = True Then
                    _etermconfig(position, 10) = 1
                Else
                    _etermconfig(position, 10) = 0
                End If

            Catch ex As Exception
                ' As in the add branch, execution continues to the final encrypt block after this
                ' message.
                MsgBox("修改失败!")
            End Try
        End If
        ' Runs after either branch, including after their caught failures; the success message
        ' appears only when EncryptFile does not throw.
        Try
            des.EncryptFile(Application.StartupPath & "\config.ini")
            des = Nothing
            configini = Nothing
            MsgBox("操作成功!")
        Catch ex As Exception
            MsgBox("操作失败!")
        End Try
    End Sub

    ''' <summary>
    ''' Tab 0 rebuilds the list from _etermconfig, so rows added or changed by Button3 show up. Tab
    ''' 1 resets the detail form to add mode, discarding any loaded profile.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        If TabControl1.SelectedIndex = 0 Then
            iniconfig()
            showconfig()

        ElseIf TabControl1.SelectedIndex = 1 Then
            clearcondetail()

        Else

        End If
    End Sub

    ''' <summary>
    ''' Removes the selected profile's section from config.ini between the decrypt and encrypt
    ''' calls, then calls GetConfig before rebuilding the list. The table itself is not edited here,
    ''' so the rebuilt list shows whatever _etermconfig holds after GetConfig.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If ConfigView1.SelectedItems.Count = 0 Then
            MsgBox("请至少选择一项!")
            Exit Sub
        End If
        Dim configname As String = ConfigView1.SelectedItems(0).Text
        Dim deletini As Cini
        Dim des As New DES()
        des.DecryptFile(Application.StartupPath & "\config.ini")
        deletini = New Cini(Application.StartupPath & "\config.ini")
        deletini.RemoveSection(configname)
        des.EncryptFile(Application.StartupPath & "\config.ini")
        des = Nothing
        deletini = Nothing
        GetConfig()
        iniconfig()
        showconfig()

    End Sub
    ''' <summary>
    ''' Copies the shared print and invoice fields into their controls. Any exception is swallowed,
    ''' so controls set before the failure keep the loaded values and the rest keep their previous
    ''' ones.
    ''' </summary>
    Private Sub getall3in1setting()
        Dim PRINTERNAME As String
        Try
            If islpt = True Then
                lptprint.Checked = True
                lptname.Text = lptno
            Else
                windowsprint.Checked = True
            End If
            Allprinter.Items.Clear()
            ' The printer list is filled from the installed printers before its text is set, so a
            ' saved name can match an item.
            For Each PRINTERNAME In PrinterSettings.InstalledPrinters
                Allprinter.Items.Add(PRINTERNAME)

            Next
            ' When def_printer matches an item, setting Text selects it and raises
            ' SelectedIndexChanged, which fills ListBox1 with that printer's paper names before
            ' the loop below searches it.
            Allprinter.Text = def_printer
            tblank.Text = topblank
            lblank.Text = leftblank

            If cpnr = True Then
                Csystem.Checked = True
            Else
                Bsystem.Checked = True
            End If
            beginnum.Text = beginno
            endnum.Text = endno
            nownum.Text = nowno
            ' Selects the first paper name equal to paperformat; when none matches, the selection
            ' is left unchanged.
            For i As Integer = 0 To ListBox1.Items.Count - 1
                If ListBox1.Items(i) = paperformat Then
                    ListBox1.SelectedIndex = i
                    Exit For
                End If
            Next
            ComboBox3.Text = invoicelang
            ComboBox4.Text = invoiceformat
            If showprice = True Then
                CheckBox1.Checked = True
            Else
                CheckBox1.Checked = False
            End If
            ' Button7 follows CheckBox2 by the same rule as CheckBox2_CheckedChanged.
            If showlocalagent = True Then
                CheckBox2.Checked = True
                Button7.Enabled = True
            Else
                CheckBox2.Checked = False
                Button7.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function AllPaperSizes() As Hashtable
        Return Nothing
    End Function


    Private Sub Allprinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Allprinter.Click


    End Sub

    ''' <summary>
    ''' Rebuilds the paper list for the chosen printer. The PrintDocument is used only to read that
    ''' printer's PaperSizes and is disposed afterwards; empty text leaves the list as it was.
    ''' </summary>
    Private Sub Allprinter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Allprinter.SelectedIndexChanged
        If Allprinter.Text <> "" Then
            ListBox1.Items.Clear()
            Dim objprint As New PrintDocument()
            objprint.PrinterSettings.PrinterName = Allprinter.Text
            For Each ps3 As PaperSize In objprint.PrinterSettings.PaperSizes
                ListBox1.Items.Add(ps3.PaperName)
            Next
            objprint.Dispose()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim printform As New Printer_Format
        ' Width and height are in millimetres from TextBox2 and TextBox3, for example 210 by
        ' 101.5. Val gives 0 for non-numeric text. Only FORM_ADDED counts as created.
        Dim nf As Integer = printform.SelectForm(TextBox1.Text, Me.Handle, Allprinter.Text, Val(TextBox2.Text), Val(TextBox3.Text), True, 0)
        ' Any result other than FORM_ADDED is reported as failure and leaves the list unchanged.
        If nf = Printer_Format.FORM_ADDED Then
            ListBox1.Items.Add(TextBox1.Text)
            MsgBox("创建成功!")
        Else
            MsgBox("创建失败!")
        End If
    End Sub

    ''' <summary>
    ''' Test print. Windows mode looks for a paper named test on the chosen printer and, if it finds
    ''' one, applies it in portrait to PrintDocument1 with that printer. Without a match,
    ''' PrintDocument1 prints with its current settings. LPT mode sends fixed text to the port named
    ''' in lptname.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If windowsprint.Checked = True Then
            Dim myPageSettings As New PageSettings
            myPageSettings.PrinterSettings.PrinterName = Allprinter.Text '打印机的名字
            For Each size As PaperSize In myPageSettings.PrinterSettings.PaperSizes
                If size.PaperName = "test" Then
                    PrintDocument1.DefaultPageSettings.PaperSize = size
                    PrintDocument1.DefaultPageSettings.Landscape = False
                    PrintDocument1.PrinterSettings.PrinterName = myPageSettings.PrinterSettings.PrinterName
                    Exit For
                End If
            Next
            PrintDocument1.Print()
        Else
            printbylpt(lptname.Text, "test   test")
        End If
    End Sub
    ''' <summary>
    ''' Draws two strings at the same point (100, 50), the second in a larger font and prefixed with
    ''' ten spaces, so the two overlap on the page. It leaves the shared nowreceiptdata holding the
    ''' second string.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim graph As Graphics = e.Graphics
        Dim font As Font = New Font("TEE", 12)
        Dim point As New PointF(100, 50)
        nowreceiptdata = "aaabbbbbb"
        If nowreceiptdata <> "" Then
            graph.DrawString(nowreceiptdata, font, Brushes.Black, point)
            font = New Font("TEC", 14)
            nowreceiptdata = Space(10) & "我们是"

            graph.DrawString(nowreceiptdata, font, Brushes.Black, point)
        Else
            e.Cancel = True
            MsgBox("NO DATA!")
        End If
    End Sub

    ''' <summary>
    ''' Saves the print settings in two steps: first the shared fields, then 3in1.ini. lptno changes
    ''' only in LPT mode, and printer name and margins only in Windows mode, but the file receives
    ''' every control's value whatever the mode. Numeric fields go through Val, so non-numeric text
    ''' becomes 0 in memory while the raw text goes to the file.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim conini As Cini
        Try
            If lptprint.Checked = True Then
                islpt = True
                lptno = lptname.Text
            Else
                islpt = False
            End If
            If windowsprint.Checked = True Then
                islpt = False
                def_printer = Allprinter.Text
                leftblank = Val(lblank.Text)
                topblank = Val(tblank.Text)
            End If
            ' When neither option is checked, cpnr keeps its previous value.
            If Bsystem.Checked = True Then cpnr = False
            If Csystem.Checked = True Then cpnr = True

            beginno = Val(beginnum.Text)
            endno = Val(endnum.Text)
            nowno = Val(nownum.Text)
            ' SelectedItem is Nothing when no paper name is selected.
            paperformat = ListBox1.SelectedItem
            invoicelang = ComboBox3.Text
            invoiceformat = ComboBox4.Text
            If CheckBox1.Checked = True Then
                showprice = True
            Else
                showprice = False
            End If
            If CheckBox2.Checked = True Then
                showlocalagent = True
            Else
                showlocalagent = False
            End If
            conini = New Cini(Application.StartupPath & "\3in1.ini")
            conini.WriteValue("PRINTER", "PRINTERNAME", Allprinter.Text)
            If lptprint.Checked = True Then
                conini.WriteValue("PRINTER", "ISLPT", 1)
            Else
                conini.WriteValue("PRINTER", "ISLPT", 0)
            End If
            conini.WriteValue("PRINTER", "PRINTPORT", lptname.Text)
            conini.WriteValue("PRINTER", "LEFTBLANK", lblank.Text)
            conini.WriteValue("PRINTER", "TOPBLANK", tblank.Text)
            If Csystem.Checked = True Then
                conini.WriteValue("PNRSYSTEM", "CPNR", 1)
            Else
                conini.WriteValue("PNRSYSTEM", "CPNR", 0)
            End If
            conini.WriteValue("INVOICENO", "STARTNO", beginnum.Text)
            conini.WriteValue("INVOICENO", "ENDNO", endnum.Text)
            conini.WriteValue("INVOICENO", "NOWNO", nownum.Text)
            conini.WriteValue("PAPER", "PAPERFORMAT", ListBox1.SelectedItem)
            conini.WriteValue("INVOICESETUP", "LANG", ComboBox3.Text)
            conini.WriteValue("INVOICESETUP", "MODE", ComboBox4.Text)
            If CheckBox1.Checked = True Then
                conini.WriteValue("INVOICESETUP", "PRICEVIEW", 1)
            Else
                conini.WriteValue("INVOICESETUP", "PRICEVIEW", 0)
            End If
            If CheckBox2.Checked = True Then
                conini.WriteValue("INVOICESETUP", "USELOCALINFO", 1)
            Else
                conini.WriteValue("INVOICESETUP", "USELOCALINFO", 0)
            End If

            conini = Nothing
            ' Remaining count includes the current number, for example end 1000 and current 990
            ' give 11.
            NowMainWin.Label3.Text = "当前报销凭证号:" & nowno & " 剩余:" & endno - nowno + 1
            MsgBox("操作成功!")
        Catch ex As Exception
            MsgBox("发生错误!")
        End Try
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked Then
            Button7.Enabled = True
        Else
            Button7.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected paper form from the chosen printer and removes it from the list only
    ''' when DelForm reports success.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim printform As New Printer_Format
        Dim formname As String = ListBox1.SelectedItem
        If printform.DelForm(Allprinter.Text, formname) Then

            MsgBox("删除格式成功!")
            ListBox1.Items.Remove(formname)
        Else
            MsgBox("删除格式失败!")
        End If

    End Sub

    Private Sub beginnum_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles beginnum.TextChanged

    End Sub

    ''' <summary>
    ''' Same enable and colour rules as Button1_Click: address mode uses only bind IP, and password
    ''' mode uses only username and password.
    ''' </summary>
    Private Sub rzmodetxt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rzmodetxt.SelectedIndexChanged
        If rzmodetxt.Text = "地址认证" Then
            usernametxt.BackColor = Color.Gray
            passwordtxt.BackColor = Color.Gray
            bindiptxt.BackColor = Color.White
            usernametxt.Enabled = False
            passwordtxt.Enabled = False
            bindiptxt.Enabled = True
        Else
            usernametxt.BackColor = Color.White
            passwordtxt.BackColor = Color.White
            bindiptxt.BackColor = Color.Gray
            usernametxt.Enabled = True
            passwordtxt.Enabled = True
            bindiptxt.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reachable only while CheckBox2 is checked, since that checkbox enables Button7.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        LocalInfo.Show()
        LocalInfo.Focus()
    End Sub

    ''' <summary>
    ''' This also fires when clearcondetail or showcondetail sets Checked in code, but only if the
    ''' state actually changes. Each time, porttxt is reset to 443 or 350; both set the port after.
    ''' </summary>
    Private Sub securitytxt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles securitytxt.CheckedChanged
        If securitytxt.Checked Then
            porttxt.Text = "443"
        Else
            porttxt.Text = "350"
        End If
    End Sub

    ''' <summary>
    ''' Closes without saving; unsaved edits on either tab are discarded.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Me.Close()
    End Sub
End Class
