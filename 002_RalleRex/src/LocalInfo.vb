''' <summary>
''' The local agent details that receipts carry when 使用本地代理人信息 is on: the agent fields of
''' [INVOICESETUP] in 3in1.ini that get3in1info reads. The description keeps one line per notice
''' line; the file holds them joined by "[LINE]", as Receiptdata splits them.
''' </summary>
Public Class LocalInfo
    Private Sub LocalInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        agentnametxt.Text = ticketagent
        addresstxt.Text = agentaddress
        teltxt.Text = agenttel
        faxtxt.Text = agentfax
        logotxt.Text = agentlogo
        desctxt.Lines = Split(agentdesc, "[LINE]")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim conini As New Cini(Application.StartupPath & "\3in1.ini")
        ticketagent = Trim(agentnametxt.Text)
        agentaddress = Trim(addresstxt.Text)
        agenttel = Trim(teltxt.Text)
        agentfax = Trim(faxtxt.Text)
        agentlogo = Trim(logotxt.Text)
        agentdesc = Join(desctxt.Lines, "[LINE]")
        conini.WriteValue("INVOICESETUP", "TICKETAGENT", ticketagent)
        conini.WriteValue("INVOICESETUP", "AGENTADDRESS", agentaddress)
        conini.WriteValue("INVOICESETUP", "TELEPHONE", agenttel)
        conini.WriteValue("INVOICESETUP", "FAX", agentfax)
        conini.WriteValue("INVOICESETUP", "LOGO", agentlogo)
        conini.WriteValue("INVOICESETUP", "DESCRIPTION", agentdesc)
        MsgBox("操作成功!")
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
