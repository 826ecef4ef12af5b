Imports System.Reflection
Imports RalleRex

''' <summary>系统>设置 (SystemSetup): connection profiles in config.ini, print and receipt settings in 3in1.ini.</summary>
<Collection("App folder")>
Public Class SetupTests
    Implements IDisposable

    ''' <summary>
    ''' AppFolder.Make gives this instance a folder of its own, which Dispose removes. The
    ''' Collection attribute keeps this class from running at the same time as other classes of the
    ''' App folder collection.
    ''' </summary>
    Private ReadOnly dir As String = AppFolder.Make()
    Private ReadOnly configini As String = Application.StartupPath & "\config.ini"
    ''' <summary>
    ''' A new MsgBoxAnswers per test, so Texts holds only the messages this test's clicks produced.
    ''' </summary>
    Private ReadOnly boxes As New MsgBoxAnswers
    Private ReadOnly form As New SystemSetup

    Public Sub New()
        ' The shared profile table is replaced by an empty one of 1000 rows and 14 columns, so
        ' profiles saved by an earlier test are not listed.
        _etermconfig = New String(999, 13) {}
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        boxes.Dispose()
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>config.ini as ND.DES decrypts it.</summary>
    Private Function Profile(ByVal name As String, ByVal key As String) As String
        ' config.ini is decrypted into a temporary file, read as an ini and the copy deleted.
        ' Reading config.ini directly gives an empty value, as the asserts show.
        Dim plain As String = Path.GetTempFileName()
        Call New ND.DES().DecryptFile(configini, plain)
        Profile = New Cini(plain).ReadValue(name, key)
        File.Delete(plain)
    End Function

    <Fact>
    Public Sub ProfileIsAddedEditedAndDeleted()
        ' Button1 opens a blank profile and Button3 saves it; the success box is the only message
        ' expected.
        form.Button1.PerformClick()
        form.confignametxt.Text = "本地"
        form.serveriptxt.Text = "127.0.0.1"
        form.usernametxt.Text = "agent"
        form.passwordtxt.Text = "pw"
        form.Button3.PerformClick()
        Assert.Equal({"操作成功!"}, boxes.Texts)
        Assert.Equal("127.0.0.1", Profile("本地", "SERVER_IP"))
        Assert.Equal("agent", Profile("本地", "USERNAME"))
        Assert.Equal("", New Cini(configini).ReadValue("本地", "SERVER_IP"))
        ' The same name again is refused, and config.ini stays encrypted.
        form.Button1.PerformClick()
        form.confignametxt.Text = "本地"
        form.Button3.PerformClick()
        Assert.Equal("已存在此配置名,本地!", boxes.Texts.Last())
        Assert.Equal("", New Cini(configini).ReadValue("本地", "SERVER_IP"))

        form.TabControl1.SelectedIndex = 0
        ' A second form reads the saved profiles anew. Selecting the row and pressing Button4
        ' opens it for editing with the name box locked.
        Dim list As New SystemSetup
        list.Show()
        Assert.Equal("本地", list.ConfigView1.Items(0).Text)
        list.ConfigView1.Items(0).Selected = True
        list.Button4.PerformClick()
        Assert.False(list.confignametxt.Enabled)
        ' Switching to 地址认证 writes ISPWD as 0 and stores the bind address.
        list.rzmodetxt.Text = "地址认证"
        list.bindiptxt.Text = "127.0.0.2"
        list.Button3.PerformClick()
        Assert.Equal("0", Profile("本地", "ISPWD"))
        Assert.Equal("127.0.0.2", Profile("本地", "BINDIP"))

        list.TabControl1.SelectedIndex = 0
        list.ConfigView1.Items(0).Selected = True
        ' Button2 deletes the selected profile: its CONFIGNAME reads back empty and the list is
        ' left with no rows.
        list.Button2.PerformClick()
        Assert.Equal("", Profile("本地", "CONFIGNAME"))
        Assert.Equal(0, list.ConfigView1.Items.Count)
        list.Close()
    End Sub

    <Fact>
    Public Sub TheTabHeaderAfterAnEditStartsANewProfile()
        ' After an edit, a click on the header of tab 1 must start a new profile, so 备用 is saved
        ' beside 本地 instead of renaming it.
        form.Button1.PerformClick()
        form.confignametxt.Text = "本地"
        form.Button3.PerformClick()
        ClickTab(0)
        form.ConfigView1.Items(0).Selected = True
        form.Button4.PerformClick()
        ClickTab(1)
        form.confignametxt.Text = "备用"
        form.Button3.PerformClick()
        Assert.Equal({"操作成功!", "操作成功!"}, boxes.Texts)
        Assert.Equal({"本地", "备用"}, {_etermconfig(0, 0), _etermconfig(1, 0)})
    End Sub

    ''' <summary>A click on a tab's header.</summary>
    Private Sub ClickTab(ByVal index As Integer)
        ' Setting SelectedIndex does not raise Click, so the form's private handler is invoked by
        ' reflection afterwards.
        form.TabControl1.SelectedIndex = index
        GetType(SystemSetup).GetMethod("TabControl1_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form.TabControl1, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub PrintAndReceiptSettingsAreSavedAndReadBackByGet3in1info()
        ' The save writes the receipt counter into the main window's label, so NowMainWin must
        ' exist.
        NowMainWin = New MainWin
        form.TabControl1.SelectedIndex = 2
        form.lptprint.Checked = True
        form.lptname.Text = "LPT2:"
        form.Csystem.Checked = True
        form.beginnum.Text = "100"
        form.endnum.Text = "150"
        form.nownum.Text = "120"
        form.ComboBox3.Text = "英文"
        form.CheckBox1.Checked = True
        form.Button8.PerformClick()
        Assert.Equal({"操作成功!"}, boxes.Texts)
        ' The remaining count includes both ends: 150 - 120 + 1 is 31.
        Assert.Equal("当前报销凭证号:120 剩余:31", NowMainWin.Label3.Text)

        ' The flags are cleared first so only get3in1info can make them True. And evaluates all
        ' three operands.
        islpt = False
        cpnr = False
        showprice = False
        get3in1info()
        Assert.True(islpt And cpnr And showprice)
        Assert.Equal({"LPT2:", "100", "150", "120", "英文"}, {lptno, beginno, endno, nowno, invoicelang})
    End Sub

    <Fact>
    Public Sub EmptyProfileNameIsRefused()
        form.Button1.PerformClick()
        form.confignametxt.Text = "  "
        form.Button3.PerformClick()
        Assert.Equal({"配置名不能为空!"}, boxes.Texts)
        ' A name of blanks counts as empty, and nothing is written, so config.ini is never
        ' created.
        Assert.False(File.Exists(configini))
    End Sub
End Class

''' <summary>
''' Answers the dialogs the program opens while it lives: each message box is closed and its text
''' kept; a file dialog is given the next name of SaveAs and its save button pressed.
''' </summary>
Friend Class MsgBoxAnswers
    Implements IDisposable
    Public ReadOnly Texts As New List(Of String)
    Public ReadOnly SaveAs As New Queue(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, so it runs inside a modal box's message loop
    ''' and can close that box.
    ''' </summary>
    Private WithEvents timer As New Timer With {.Interval = 50, .Enabled = True}

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        ' OpenForms is copied first because closing a box changes the collection while it is being
        ' walked.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Texts.Add(CStr(Field(f, "msgbox_text")))
                ' Setting DialogResult ends the modal loop and returns OK to the caller.
                f.DialogResult = DialogResult.OK
            ElseIf f.GetType().Name = "DialogForm" AndAlso f.Visible AndAlso SaveAs.Count > 0 Then
                ' The form's owner field holds the file dialog, whose private name box and save
                ' button are then driven as a user would drive them.
                Dim dialog As Object = Field(f, "owner")
                CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = SaveAs.Dequeue()
                CType(Field(dialog, "openSaveButton"), Button).PerformClick()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks up the base types until one declares the private field, so the name must exist
    ''' somewhere in the chain.
    ''' </summary>
    Private Shared Function Field(ByVal o As Object, ByVal name As String) As Object
        Dim t As Type = o.GetType()
        While t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            t = t.BaseType
        End While
        Return t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
