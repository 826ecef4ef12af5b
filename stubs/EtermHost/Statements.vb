' The receipt statements that the terminal sends with sendcmd(text, 2, receiver) (Receiptdata's
' "<Statement><Info1>..</Info1><Info2>..</Info2></Statement>"): the answer goes back in one reply
' frame, as the text that Receiptdata.receiptmessage receives.
Public Module Statements
    ''' <summary>The host's answer to one statement. Extension point: the receipt service answers here.</summary>
    Public Function Answer(ByVal statement As String) As String
        Return Receipts.Answer(statement)
    End Function
End Module
