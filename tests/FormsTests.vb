' Rules of the program's own dialogs: a timer taps their buttons while they are open.
Public Class FormsTests

    Private Shared Sub Later(ByVal pAct As Action, Optional ByVal piMs As Integer = 300)
        Dim t As New Windows.Forms.Timer With {.Interval = piMs}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               pAct()
                           End Sub
        t.Start()
    End Sub

    ' The first control of the form of that type (and caption, if given).
    Private Shared Function Ctl(Of T As Windows.Forms.Control)(ByVal pForm As Windows.Forms.Form, Optional ByVal psText As String = Nothing) As T
        For Each oCtl As Windows.Forms.Control In pForm.Controls
            If TypeOf oCtl Is T AndAlso (psText Is Nothing OrElse oCtl.Text = psText) Then Return oCtl
        Next
        Return Nothing
    End Function

    Private Shared Sub Tap(ByVal pForm As Windows.Forms.Form, ParamArray psKeys() As String)
        For Each s In psKeys
            Ctl(Of Windows.Forms.Button)(pForm, s).PerformClick()
        Next
    End Sub

    <Fact>
    Public Sub SetInvoice_TakesEightDigitsOrNone()
        Dim f As New AVM03.fmSetInvoice()
        Dim sBNo As String = "87654321"
        Dim bOpenAfter7 As Boolean
        Later(Sub() f.Close(), 10000)                                   'a dialog left open fails, not hangs
        Later(Sub()
                  Ctl(Of Windows.Forms.TextBox)(f).Text = ""
                  Tap(f, "1", "2", "3", "4", "5", "6", "7", "確認")
                  bOpenAfter7 = f.DialogResult = Windows.Forms.DialogResult.None  'seven digits are refused
                  Tap(f, "8", "9", "確認")                              'the ninth is not taken
              End Sub)
        Assert.True(f.ShowForm(sBNo))
        Assert.True(bOpenAfter7)
        Assert.Equal("12345678", sBNo)

        Later(Sub()
                  Ctl(Of Windows.Forms.TextBox)(f).Text = ""
                  Tap(f, "確認")
              End Sub)
        Assert.True(f.ShowForm(sBNo))                                   'no tax ID
        Assert.Equal("", sBNo)

        sBNo = "12345678"
        Later(Sub() Tap(f, "離開"))
        Assert.False(f.ShowForm(sBNo))
        Assert.Equal("12345678", sBNo)
    End Sub

    <Fact>
    Public Sub Msg_WithSecondsClosesItself()
        Dim f As New AVM03.frmMsg()
        Dim bOKShown As Boolean = True
        Later(Sub() f.Close(), 10000)
        Later(Sub() bOKShown = Ctl(Of Windows.Forms.Button)(f, "確定").Visible)
        Dim sw = Diagnostics.Stopwatch.StartNew()
        f.ShowMsg("wait", 1, True)
        Assert.InRange(sw.ElapsedMilliseconds, 900, 5000)
        Assert.False(bOKShown)                                          'the user must wait
    End Sub

End Class
