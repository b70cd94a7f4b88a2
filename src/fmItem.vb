' A modal dialog that collects a quantity and an optional note for one menu item. ShowInput fills
' in the description, the price label and, when a matching JPG exists in the configured image
' folder, a picture, then blocks in ShowDialog until a button hides the form. The quantity buttons
' edit lblQty; cmdOK copies it into msQty and sets mbInputOK, while cmdExit clears that flag.
' ShowInput reads those two fields after the dialog returns. The note button fills txtItemNote
' either from a database pick list or from a separate note form, depending on the control flag.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports ADODB
Imports System.Security.Cryptography

Public Class fmItem
    Private msDefault As String = ""
    ''' <summary>
    ''' Set True only by the OK paths just before hiding; ShowInput resets it on every call so an
    ''' earlier OK cannot leak into a later cancel.
    ''' </summary>
    Private mbInputOK As Boolean = False
    ''' <summary>
    ''' Quantity text handed back to the caller through psQty.
    ''' </summary>
    Private msQty As String
    Private miTypeNo As Integer
    Private msImagePath As String
    ''' <summary>
    ''' Caller-supplied flag; the value "AN" switches the note button to the database pick list.
    ''' </summary>
    Private msCtrlFlag As String = ""
    Private msItemName As String = ""
    ''' <summary>
    ''' Called once from the constructor after InitializeComponent, so the controls already exist;
    ''' the image folder is read from the MenuJPG ini key only here, so it is fixed for the life of
    ''' this instance.
    ''' </summary>
    Private Sub initForm()
        On Error GoTo Err_Handler

        C1SizerLight1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        DoEvents()
        Timer1.Interval = 1000
        Timer1.[Enabled] = True
        initCaption(Me)
        Me.Text = ""
        ' Hides the title-bar control box, so the form's own buttons are the intended way to close
        ' it.
        Me.ControlBox = False
        msImagePath = getIni("MenuJPG")
        Me.Cursor = Cursors.Default
        DoEvents()
        C1SizerLight1.Enabled = True
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("initForm")
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True and writes psQty and psNote only when the user confirms; on cancel both ByRef
    ''' arguments keep whatever the caller passed in.
    ''' </summary>
    Public Function ShowInput(ByRef psQty As String, ByRef psNote As String, piTypeNo As Integer, psItemName As String _
                              , psItemCode As String, psCtrlFlag As String, psPrice1 As String) As Boolean
        On Error GoTo Err_Handler
        miTypeNo = piTypeNo
        msItemName = psItemName
        msCtrlFlag = psCtrlFlag
        ' The same instance can be shown repeatedly, so the result flag and note are cleared
        ' before each display.
        mbInputOK = False
        ShowInput = False
        txtItemNote.Text = ""
        txtItemDscp.Text = msItemName
        ' For item "Tea" with price "30" the label reads "Tea $30".
        lblItemDscp.Text = msItemName & " $" & psPrice1
        picItemImg.Visible = False
        If DirExists(msImagePath) Then
            Dim sPicFile As String
            ' The picture is looked up by item code, as that code plus ".jpg" inside the image
            ' folder; if the folder or file is missing, the picture stays hidden.
            sPicFile = AddBackslash(msImagePath, "\") & psItemCode & ".jpg"
            If FileExists(sPicFile) Then
                picItemImg.Load(FSPath(sPicFile))
                picItemImg.Visible = True
            End If
        End If
        ' Each display starts from a quantity of 1.
        lblQty.Text = "1"
        ' Blocks until a button calls Hide, which ends the modal loop and returns control here.
        ShowDialog()
        If mbInputOK = False Then Exit Function
        psNote = txtItemNote.Text
        psQty = msQty
        picItemImg.Visible = False
        ShowInput = True
        On Error Resume Next
        Exit Function
Err_Handler:
        ErrorProc("psInputText")
        Resume Next
        Exit Function
    End Function
    Private Sub writeFG(ByVal psType As String, ByVal psMessage As String)
        On Error GoTo Err_Handler

        WriteLog(psType & ":" & psMessage)
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("writeFG")
        Resume Next
    End Sub

    Private Sub fmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim sDateTime As String = Format(Now, "HH:mm:ss")
    End Sub
    Private Sub cmdViewLog_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo Err_Handler
        Dim sPath As String = Application.StartupPath
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdViewLog_Click")
        Resume Next
    End Sub

    Private Sub cmdExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub cmdViewLog_Click_1(sender As Object, e As EventArgs)

    End Sub

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        initForm()
    End Sub
    ''' <summary>
    ''' Takes the quantity from the numeric keypad form; cancelling the keypad leaves this dialog
    ''' open and unchanged.
    ''' </summary>
    Private Sub cmd10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sOutput As String
        If frmNumKey.ShowInput(sOutput, "", "") = False Then Exit Sub
        msQty = sOutput
        mbInputOK = True
        Me.Hide()
    End Sub
    Private Sub cmdMinus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMinus.Click
        On Error GoTo Err_Handler
        Dim iQty As Integer = CInt(ValFS(lblQty.Text))
        ' Keeps the quantity at least 1: at 1 the button does nothing.
        If iQty < 2 Then Exit Sub
        lblQty.Text = iQty - 1
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdMinus_Click")
        Resume Next
    End Sub
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        On Error GoTo Err_Handler
        Dim iQty As Integer = CInt(ValFS(lblQty.Text))
        ' No upper limit is applied when increasing.
        lblQty.Text = iQty + 1
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdAdd_Click")
        Resume Next
    End Sub
    Private Sub cmdItemNote_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdItemNote.Click
        Dim sPickOutput As String
        On Error GoTo Err_Handler
        Dim sDefault As String = ""
        ' With "AN", notes whose remark equals the item name and whose TypeNo is over 1000 are
        ' tried first. If none are found, it falls back to notes for the item's own type,
        ' excluding remarks that contain POS.
        If msCtrlFlag = "AN" Then
            vSQL = "Select * from menunote"
            vSQL = vSQL & " where TypeNo > 1000 and remark = " & QuotStr(msItemName, False)
            vSQL = vSQL & " order by typeno, listno"
            Dim rs As FitsRS = goFC.Execute(vSQL, 0)
            If rs.EOF Then
                vSQL = "Select * from menunote"
                vSQL = vSQL & " where TypeNo = " & miTypeNo
                vSQL = vSQL & " and not ( remark like '%POS%'  ) "
                vSQL = vSQL & " order by listno"
                rs = goFC.Execute(vSQL, 0)
            End If

            Dim saRet As New List(Of String)
            Do Until rs.EOF()
                saRet.Add(rs.Item("ItemNote") & "")
                rs.MoveNext()
            Loop
            ' When no rows are found, no picker is shown; sPickOutput stays unassigned and the
            ' note box ends up empty.
            If saRet.Count > 0 Then
                sPickOutput = ""
                ' Cancelling the picker exits before the assignment, so the existing note is kept.
                If fmPickBtn.ShowPick(sPickOutput, _T("請指定口味(必選)", ""), saRet) = False Then Exit Sub
            End If
        Else
            If fmItemNote.ShowForm(miTypeNo, sPickOutput, "", "") = False Then Exit Sub
        End If
        txtItemNote.Text = sPickOutput

        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdItemNote_Click")
        Resume Next
    End Sub

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExit.Click
        On Error Resume Next
        mbInputOK = False
        Me.Hide()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error GoTo Err_Handler
        ' The label text is passed back exactly as shown, with no numeric conversion.
        msQty = lblQty.Text
        mbInputOK = True
        Me.Hide()
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdOK_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Preset buttons replace the current quantity outright rather than adding to it.
    ''' </summary>
    Private Sub cmdN01_Click(sender As Object, e As EventArgs) Handles cmdN01.Click
        On Error GoTo Err_Handler
        lblQty.Text = 1
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdN01_Click")
        Resume Next
    End Sub

    Private Sub cmdN02_Click(sender As Object, e As EventArgs) Handles cmdN02.Click
        On Error GoTo Err_Handler
        lblQty.Text = 2
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdN02_Click")
        Resume Next
    End Sub

    Private Sub cmdN03_Click(sender As Object, e As EventArgs) Handles cmdN03.Click
        On Error GoTo Err_Handler
        lblQty.Text = 3
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdN03_Click")
        Resume Next
    End Sub

    Private Sub cmdN04_Click(sender As Object, e As EventArgs) Handles cmdN04.Click
        On Error GoTo Err_Handler
        lblQty.Text = 4
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdN04_Click")
        Resume Next
    End Sub

    Private Sub cmdN05_Click(sender As Object, e As EventArgs) Handles cmdN05.Click
        On Error GoTo Err_Handler
        lblQty.Text = 5
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdN05_Click")
        Resume Next
    End Sub
End Class
