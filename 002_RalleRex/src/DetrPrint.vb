Partial Public Class DetrPrint
    Dim _tktno, _reception As String
    Dim _mw As MainWin
    Dim _op As OfflinePrint
    Dim _bindsocket As Socket
    Dim _detrtype As String
    Public Sub New(ByVal tktno As String, ByVal reception As String, ByVal MW As MainWin, ByVal bindconfig As Socket, ByVal detrtype As String)
        _tktno = tktno
        ' A reception shorter than 10 characters becomes ten zeros. detrcmd is still passed the
        ' raw argument.
        If reception = "" Or reception.Length < 10 Then
            _reception = "0000000000"
        Else
            _reception = reception
        End If
        _mw = MW
        _bindsocket = bindconfig
        _detrtype = detrtype
        detrcmd(tktno, reception, detrtype)
    End Sub

    Public Sub New(ByVal tktno As String, ByVal reception As String, ByVal op As OfflinePrint, ByVal bindconfig As Socket, ByVal detrtype As String)
        _tktno = tktno
        If reception = "" Or reception.Length < 10 Then
            _reception = "0000000000"
        Else
            _reception = reception
        End If
        _op = op
        _bindsocket = bindconfig
        _detrtype = detrtype
        detrcmd(tktno, reception, detrtype)
    End Sub

    Public Sub detrcmd(ByVal tktno As String, ByVal reception As String, ByVal detrtype As String)
        If detrtype = "方式1" Then
            ' Inserts a dash after the first three characters. For example, 7812345678901 becomes
            ' 781-2345678901.
            If Mid(tktno, 4, 1) <> "-" Then
                tktno = Left(tktno, 3) & "-" & Mid(tktno, 4)
            End If

            ' Only the 3 + dash + 10 form, 14 characters, is queried.
            If tktno.Length <> 14 Then
                MsgBox("TICKET NUMBER")
                Exit Sub
            End If

            Dim receiptdata As New Receiptdata()
            ' When built through the OfflinePrint constructor, _mw is Nothing here.
            Dim result As String = receiptdata.querydata2(_bindsocket.getconfigname, "行程单:电子客票", "", tktno, _mw, "0", "EN", "tipC3", True)
            GetDetrResult(FilterTxt(result))
            
        ElseIf detrtype = "方式2" Then
            ' The reply arrives later through the socket, addressed to this object.
            _bindsocket.sendcmd("detr:tn/" & tktno, Me)
        ElseIf detrtype = "PNR" Then
            Dim receiptdata As New Receiptdata()
            ' Same query as the first mode, but without dash insertion or length check.
            Dim result As String = receiptdata.querydata2(_bindsocket.getconfigname, "行程单:电子客票", "", tktno, _mw, "0", "EN", "tipC3", True)
            GetDetrResult(FilterTxt(result))
        End If

    End Sub

    ''' <summary>The reply to "detr:tn/..." (方式2), handed on by the socket.</summary>
    Public Sub detrresult(ByVal result As String)
        GetDetrResult(FilterTxt(result))
    End Sub

    ''' <summary>
    ''' Strips the control characters 0x0B and 0x1B–0x1E from the reply before it is parsed.
    ''' </summary>
    Private Function FilterTxt(ByVal txt As String) As String
        Return Replace(Replace(Replace(Replace(Replace(txt, ChrW(&H1E), ""), ChrW(&H1C), ""), ChrW(&H1B), ""), ChrW(&H1D), ""), ChrW(&HB), "")
    End Function
    

End Class
Partial Public Class DetrPrint
    ''' <summary>
    ''' Takes a ticket display (from querydata2, or the host's reply to "detr:tn/" that the
    ''' connection hands over) to the form that asked. The offline form lists each ticket; a PNR
    ''' query gives "ticket,,display" entries joined by "##,". The main window fills its offline
    ''' receipt panel. A reply without a passenger line is the host's refusal and is shown as it is;
    ''' none (an unknown PNR, which querydata2 has told of already) shows nothing.
    ''' </summary>
    Private Sub GetDetrResult(ByVal result As String)
        If InStr(result, "PASSENGER:", CompareMethod.Text) = 0 Then
            If result <> "" Then MsgBox(result)
            Exit Sub
        End If
        If Not _op Is Nothing Then
            For Each entry As String In Split(result, "##,")
                Dim p As Integer = InStr(entry, ",,")
                If _detrtype = "PNR" And p > 0 Then
                    _op.Invoke(New OfflinePrint.addtktnoCallBack(AddressOf _op.addtktno), Left(entry, p - 1), Mid(entry, p + 2))
                Else
                    _op.Invoke(New OfflinePrint.addtktnoCallBack(AddressOf _op.addtktno), _tktno, entry)
                End If
            Next
        ElseIf Not _mw Is Nothing Then
            _mw.Invoke(New MainWin.inidetrcallback(AddressOf _mw.inidetr), result)
        End If
    End Sub
End Class
