' === 輸入買方統一編號 ===
Public Module fmSetInvoice
    ''' <summary>
    ''' The buyer's tax ID on the on-screen keypad. psBNo is written only on OK; cancel returns
    ''' False.
    ''' </summary>
    Public Function ShowForm(ByRef psBNo As String) As Boolean
        Return frmANumKey.ShowInput2(psBNo, "請輸入統一編號8碼", psBNo)
    End Function
End Module
