''' <summary>
''' LINE Pay through the payment gateway named by AP7.ini [PARAM] LINEPAY_URL (host:port). One
''' request line "PAY|TKAPID|TxnAmt|code" is answered by one line "OK|TKNo" or "ERR|message".
''' </summary>
Module bmCTK
    ''' <summary>
    ''' The caller fills TKAPID, TxnAmt and TKNo (the scanned payment code). On approval ProcCTK
    ''' overwrites TKNo with the gateway's serial; otherwise it fills ErrorMsg.
    ''' </summary>
    Public Structure UDT_CTK
        Dim TKAPID As String
        Dim TxnType As String
        Dim CTK_Request As String
        Dim TxnAmt As Integer
        Dim TKNo As String          '付款條碼, 核准後為交易序號
        Dim ErrorMsg As String
    End Structure

    Public Function ProcCTK(ByRef pCTK As UDT_CTK, ByVal pbShowMsg As Boolean) As Boolean
        Dim lsURL() As String = Split(getIni("PARAM", "LINEPAY_URL"), ":")
        Dim lsAns As String
        Dim lTcp As System.Net.Sockets.TcpClient = Nothing
        pCTK.ErrorMsg = ""
        ' The setting must split on ':' into exactly host and port. A value with no colon or more
        ' than one fails here without connecting.
        If UBound(lsURL) <> 1 Then
            pCTK.ErrorMsg = _T("未設定LINEPAY_URL", "")
            Return False
        End If
        Try
            lTcp = New System.Net.Sockets.TcpClient(lsURL(0), CInt(ValFS(lsURL(1))))
            ' giPayTimeOut is in seconds. A reply slower than that throws, and the Catch returns
            ' False with the exception text.
            lTcp.ReceiveTimeout = giPayTimeOut * 1000
            Dim lUTF8 As New System.Text.UTF8Encoding(False)
            Dim lWriter As New IO.StreamWriter(lTcp.GetStream(), lUTF8)
            lWriter.Write("PAY|" & pCTK.TKAPID & "|" & pCTK.TxnAmt & "|" & pCTK.TKNo & vbLf)
            lWriter.Flush()
            ' Appending "" turns Nothing (a connection closed before any line) into "", which ends
            ' at the no-response message.
            lsAns = New IO.StreamReader(lTcp.GetStream(), lUTF8).ReadLine() & ""
            WriteLog("ProcCTK:" & pCTK.TxnAmt & "," & lsAns)
            If LeftFS(lsAns, 3) = "OK|" Then
                ' For example, "OK|A123" leaves TKNo = "A123".
                pCTK.TKNo = Mid(lsAns, 4)
                Return True
            End If
            If LeftFS(lsAns, 4) = "ERR|" Then
                pCTK.ErrorMsg = Mid(lsAns, 5)
            Else
                pCTK.ErrorMsg = _T("付款主機無回應", "") & lsAns
            End If
        Catch ex As Exception
            pCTK.ErrorMsg = ex.Message
        Finally
            ' Runs on every path, including the Return True inside Try.
            If lTcp IsNot Nothing Then lTcp.Close()
        End Try
        Return False
    End Function
End Module
