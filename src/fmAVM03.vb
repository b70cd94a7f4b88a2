' Ordering screen that builds a row of category buttons and a grid of item cells at run time,
' fills them from the MENUTYPE and MENUITEM tables, and passes each tapped item to
' fmList.AddOrderTmp, which records it in the fgTmp order grid. The constructor runs initParamReg
' before initMenuDisp because the generated buttons take their font sizes from the values it
' loads; initMenuDisp then lays out both panels and shows the first page of categories. The three
' item lists are index-aligned per cell, and miTypeNo, pnlMenuType.Tag and cmdNextPage.Tag carry
' the current category and page between handlers. Checkout goes through fmList.ShowCheck or the
' LinePay handler, and most handlers stamp gsTime, which Timer2 compares with giTimeOut.
Imports System.io
Public Class fmAVM03
    ''' <summary>
    ''' mItemButtonList, mItemImageList and mItemNameList get one entry per item cell, appended in
    ''' the same order, so an index found in one list addresses the same cell in the other two.
    ''' mTypeButtonList holds the category buttons in row-major order.
    ''' </summary>
    Private mItemButtonList As New List(Of Button)
    Private mItemImageList As New List(Of PictureBox)
    Private mItemNameList As New List(Of Button)
    Private mTypeButtonList As New List(Of Button)
    Private msMenuFontName As String = ""
    ''' <summary>
    ''' Loaded by initParamReg. The two font sizes must be set before AddButtonToPanel runs, because
    ''' every generated button builds its Font from them.
    ''' </summary>
    Dim mvDispItemByNo, mvMenuTypeFontSize As Object, mvMenuItemFontSize As Object, mvDiscountRound As Object
    Dim msCalcService As Object, msServiceNoAdjust As Object, mvServiceRate As Object, msDiscountNoService As Object
    ''' <summary>
    ''' Selected category number. It is -1 while the ranking view is shown, and the item click
    ''' handlers then ignore taps.
    ''' </summary>
    Private miTypeNo As Integer = 0
    Private msTypeName As String = ""
    ''' <summary>Form Show Name</summary>
    Public Sub ShowForm()
        On Error GoTo ErrHand
        ' Resetting gsTime here makes Timer2 measure idle time from when the form is shown.
        gsTime = Now()
        Me.Show()
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("fmAVM01_ShowForm")
        Resume ExitPoint
    End Sub

    Private Sub initForm()
        On Error GoTo ErrHand
        ' The sizer stays disabled from here until the order-grid layout at the end is done.
        C1SizerLight1.Enabled = False
        Cursor = Cursors.WaitCursor
        Dim lsTitle As String
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        DoEvents()
        ' The designer buttons cmdMenuItem and cmdMenuType stay hidden; AddButtonToPanel copies
        ' their BackColor into every generated button.
        Me.cmdMenuItem.Visible = False
        Me.cmdMenuType.Visible = False
        Dim toolTipForTest As New ToolTip()
        Call initCaption(Me)
        ' Must run before initMenuDisp so that the font sizes exist when the buttons are created.
        Call initParamReg()
        Call initMenuDisp()
        pnlMenuType.Focus()
        Cursor = Cursors.Default
        If gsAVM_LINEPAY = "Y" Then cmdLinePay.Visible = True
        ' The order grid gets three columns (item, quantity, amount) and only the header row;
        ' fmList.AddOrderTmp adds the rows later.
        fgTmp.Cols = 3 : fgTmp.Rows = 1
        fgTmp.ColWidth(0) = 250
        fgTmp.ColWidth(1) = 60
        fgTmp.ColWidth(2) = 90
        fgTmp.Item(0, 0) = "已點選餐品"
        fgTmp.Item(0, 1) = "數量"
        fgTmp.Item(0, 2) = "金額"
        ' Places the order grid 10 pixels above the pay button; fgTmp_Click and cmdUpDown_Click
        ' later move it from this position.
        fgTmp.Top = cmdPayCheck.Top - 10
        DoEvents()
        C1SizerLight1.Enabled = True
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("initForm")
        Resume ExitPoint
    End Sub
    ''' <summary>
    ''' Runs after the constructor, so it needs initMenuDisp to have created at least one category
    ''' button; it selects the first one.
    ''' </summary>
    Private Sub fmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        mTypeButtonList(0).PerformClick()
    End Sub
    Public Sub New()
        Call InitializeComponent()
        Call initForm()
    End Sub

    ''' <summary>
    ''' Maps the number of visible categories to a row count: more than 18 gives 4, 13 to 18 gives
    ''' 3, and otherwise 2. For example, 15 categories give 3. An empty result or an error returns
    ''' the initial 5.
    ''' </summary>
    Private Function SetTypeRow() As Integer
        On Error GoTo ErrHand
        Dim liCount, liRows As Integer
        Dim lsTypeNo, lsTypeName As String
        Dim lsSQL As String = ""
        Dim lRs As FitsRS
        liRows = 5

        ' Same filter as DispMENUTYPE: numbers below 900, no POS or IX remark, and the two named
        ' special categories excluded.
        lsSQL = "SELECT Count(TypeName) as CountType FROM MENUTYPE"
        lsSQL += " WHERE TypeNo < 900 "
        lsSQL += " and not ( remark like '%POS%'  ) "
        lsSQL += "  and not ( remark = 'IX' ) "
        lsSQL += " and TypeName <> " & QuotStr(_T("非折扣類", ""), False)
        lsSQL += " and TypeName <> " & QuotStr(_T("券類", ""), False)
        lRs = goFC.Execute(lsSQL, 0)
        If lRs.EOF Then

        Else
            liCount = lRs("CountType")
            If liCount > 18 Then
                liRows = 4
            ElseIf liCount > 12 Then
                liRows = 3
            Else
                liRows = 2
            End If

        End If
ExitPoint:
        On Error Resume Next
        Return liRows
ErrHand:
        ErrorProc("SetTypeRow")
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Builds both button grids and loads the first category page. It is called once from initForm.
    ''' </summary>
    Public Sub initMenuDisp()
        On Error GoTo ErrHand 'Issue6522
        Dim liRows, liItemRows, liItemCols As Integer
        Dim lsTypeNo, lsTypeName, lsSQL As String
        Dim lRs As FitsRS
        Dim lsIniL1, lsIniL2 As String
        lsTypeNo = ""
        lsTypeName = ""

        ' One category row is used, which selects the fixed 60-pixel panel height; the item panel
        ' starts right below it.
        liRows = 1
        msMenuFontName = goFC.Param("MenuFontName", "")
        If liRows = 1 Then
            pnlMenuType.Height = 60
        ElseIf liRows < 4 Then
            pnlMenuType.Height = liRows * 55
        ElseIf liRows < 5 Then
            pnlMenuType.Height = liRows * 50
        Else
            pnlMenuType.Height = liRows * 45
        End If
        pnlMenuType.Top = 0
        pnlMenuItem.Top = pnlMenuType.Height
        liItemCols = 6 : liItemRows = 5
        ' MenuItemXY is read as "colsXrows", case-insensitive. For example, "4x5" gives 4 columns
        ' and 5 rows, and "8" gives 6 columns with the default 5 rows. Both values are clamped to
        ' the range 3 to 6.
        lsIniL1 = getIni("MenuItemXY")
        If lsIniL1 <> "" Then
            lsIniL1 = UCase(lsIniL1)
            Dim lsIni() As String
            lsIni = Split(lsIniL1, "X")
            liItemCols = Convert.ToInt32(ValFS(lsIni(0)))
            If lsIni.Length > 1 Then
                liItemRows = Convert.ToInt32(ValFS(lsIni(1)))
            End If
            If liItemCols < 3 Then liItemCols = 3
            If liItemCols > 6 Then liItemCols = 6

            If liItemRows < 3 Then liItemRows = 3
            If liItemRows > 6 Then liItemRows = 6
        End If
        ' Six category buttons in the one row. The item grid gets cols × rows cells, for example 6
        ' × 5 = 30.
        AddButtonToPanel(pnlMenuType, liRows, 6, mTypeButtonList)
        AddButtonToPanel(pnlMenuItem, liItemRows, liItemCols, mItemButtonList)
        DispMENUTYPE("")
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("initMenuDisp")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Fills the category buttons starting at TypeNo psTypeNo, or from the first category when
    ''' psTypeNo is empty, and then selects the first button shown.
    ''' </summary>
    Private Sub DispMENUTYPE(psTypeNo As String)
        On Error GoTo ErrHand
        Dim liMax = mTypeButtonList.Count
        Dim liCount, liIndex, liList As Integer
        Dim lsSceneNo, lsTypeNo, lsTypeName As String
        Dim lRs As FitsRS, lOb As Object
        Dim lButton As Button, lButton2 As Button

        lsSceneNo = ""

        vSQL = "SELECT Count(TypeName) as CountType FROM MENUTYPE"
        vSQL += " WHERE TypeNo < 900 "
        vSQL += " and not ( remark like '%POS%'  ) "
        vSQL += "  and not ( remark = 'IX' ) "
        vSQL += " and TypeName <> " & QuotStr(_T("非折扣類", ""), False)
        vSQL += " and TypeName <> " & QuotStr(_T("券類", ""), False)
        lRs = goFC.Execute(vSQL, 0)
        If lRs.EOF Then

        Else
            ' liCount is the total number of qualifying categories. The paging query below is not
            ' limited by it, so the later check on liCount only stops the loop when there are more
            ' rows than categories.
            liCount = lRs("CountType")
            vSQL = "SELECT TypeNo, TypeName, Remark FROM MENUTYPE"
            vSQL += " WHERE TypeNo < 900 "
            vSQL += " and not ( remark like '%POS%'  ) "
            vSQL += "  and not ( remark = 'IX' ) "
            vSQL += " and TypeName <> " & QuotStr(_T("非折扣類", ""), False)
            vSQL += " and TypeName <> " & QuotStr(_T("券類", ""), False)
            ' A start number from the paging button limits the query to categories at or after it.
            If psTypeNo <> "" Then
                vSQL += " and TypeNo >= " & psTypeNo
            End If
            vSQL += " ORDER By TypeNo"
            lRs = goFC.Execute(vSQL, 0)
            liIndex = -1
            While Not lRs.EOF
                liIndex += 1
                If liIndex >= liCount Then Exit While

                lButton = mTypeButtonList.Item(liIndex)
                lButton.Visible = True
                ' When the last button is reached and there are more categories than buttons, this
                ' slot becomes the paging button. Its Tag is the TypeNo that would have been shown
                ' here, so the next page starts at that category. Example: 6 buttons and
                ' categories 1–8 show 1–5 and tag the sixth button 6.
                If liIndex = liMax - 1 Then
                    If liCount > liMax Then
                        lButton.Tag = lRs("TypeNo")
                        lButton.Text = "下一頁"
                        Exit While
                    End If
                End If
                lButton.Tag = lRs("TypeNo")
                lButton.Text = lRs("TypeName")
                lOb = lRs("Remark")
                ' A Remark starting with &H sets the button colour through TranlateColor. Colour
                ' is never reset, so a reused slot keeps any colour it got earlier.
                If LeftFS(lOb, 2) = "&H" Then lButton.BackColor = TranlateColor(lOb, Color.Cyan, True)
                lRs.MoveNext()
            End While
            ' Hides the unused buttons. On a page reached by paging, the last button stays a
            ' paging button with an empty Tag. Val("") is 0, so clicking it reloads from TypeNo 0,
            ' which brings back the first page. In the example above, page two shows 6–8 and wraps
            ' back.
            For liList = liIndex + 1 To mTypeButtonList.Count - 1
                lButton2 = mTypeButtonList.Item(liList)
                If psTypeNo <> "" Then
                    If liList = (mTypeButtonList.Count - 1) Then
                        lButton2.Tag = ""
                        lButton2.Text = "下一頁"
                    Else
                        lButton2.Text = ""
                        lButton2.Visible = False
                    End If
                Else
                    lButton2.Text = ""
                    lButton2.Visible = False
                End If


            Next
            ' Selecting the first visible category loads its items through cmdMenuType_Click.
            mTypeButtonList(0).PerformClick()
        End If
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("DispMENUTYPE")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Creates a piRows × piCols grid of flat buttons sized to fill pPanel with 5-pixel gaps. The
    ''' panel name decides the click handler, and for the item panel it also decides the extra
    ''' picture and name controls. Other panel names get plain buttons with no handler.
    ''' </summary>
    Private Sub AddButtonToPanel(ByRef pPanel As Panel,
                                 piRows As Integer, piCols As Integer,
                                 ByRef pList As List(Of Button))
        On Error GoTo ErrHand
        If piRows <= 0 Then Exit Sub
        Dim liButtonHeight, liButtonWidth As Integer
        Dim lFont As Font, lsFontName As String
        Dim liTotWidthSub, liTotHeightSub, liMargin As Integer
        Dim liTop, liLeft, liRows, liCols As Integer
        Dim lButton As Button, lButton2 As Button
        Dim lPic As PictureBox
        ' Removes the panel's controls, but the lists are only appended to. Index alignment
        ' between the item lists therefore depends on each panel being built once.
        pPanel.Controls.Clear()
        liMargin = 5 '邊際
        ' Size example: a 600-pixel-wide panel with 6 columns loses 7 × 5 = 35 pixels to gaps, so
        ' each button is Int(565 / 6) = 94 wide. Column 2 then starts at 5 + 2 × 99 = 203.
        liTotHeightSub = (piRows + 1) * liMargin
        liButtonHeight = Int((pPanel.Height - liTotHeightSub) / piRows)
        liTotWidthSub = (piCols + 1) * liMargin
        liButtonWidth = Int((pPanel.Width - liTotWidthSub) / piCols)
        If msMenuFontName = "" Then
            lsFontName = "Arial"
        Else
            lsFontName = msMenuFontName
        End If
        For liRows = 0 To piRows - 1
            For liCols = 0 To piCols - 1
                lButton = New Button
                lButton.Width = liButtonWidth
                lButton.Height = liButtonHeight
                lButton.Left = liMargin + liCols * (liMargin + liButtonWidth)
                lButton.Top = liMargin + liRows * (liMargin + liButtonHeight)
                lFont = lButton.Font
                lButton.FlatStyle = FlatStyle.Flat
                lButton.FlatAppearance.BorderSize = 0
                lButton.TabStop = False

                pPanel.Controls.Add(lButton)
                '建立按鈕
                If pPanel.Name = "pnlMenuType" Then
                    lButton.Font = New Font(lsFontName, mvMenuTypeFontSize)
                    lButton.BackColor = cmdMenuType.BackColor
                    AddHandler lButton.Click, AddressOf cmdMenuType_Click
                ElseIf pPanel.Name = "pnlMenuItem" Then
                    lButton.Font = New Font(lsFontName, mvMenuItemFontSize)
                    lButton.BackColor = cmdMenuItem.BackColor

                    AddHandler lButton.Click, AddressOf cmdMenuItem_Click


                    ' Each item cell also gets a hidden picture covering the top 66% of the cell.
                    ' With a 100-pixel cell, the picture is 66 pixels tall and the name button
                    ' below it gets the remaining 34. The Disp routines show either the plain
                    ' button or this picture-and-name pair.
                    lPic = New PictureBox
                    lPic.Width = lButton.Width
                    lPic.Top = lButton.Top
                    lPic.Left = lButton.Left
                    lPic.Height = lButton.Height * 0.66
                    lPic.Visible = False
                    lPic.SizeMode = PictureBoxSizeMode.StretchImage
                    AddHandler lPic.Click, AddressOf picItemImg_Click
                    pPanel.Controls.Add(lPic)
                    mItemImageList.Add(lPic)

                    lButton2 = New Button
                    lButton2.Width = lButton.Width
                    lButton2.Top = lPic.Top + lPic.Height
                    lButton2.Left = lButton.Left
                    lButton2.Height = lButton.Height - lPic.Height
                    lButton2.Visible = False
                    lButton2.Font = New Font(lsFontName, mvMenuItemFontSize)
                    lButton2.BackColor = cmdMenuItem.BackColor
                    lButton2.FlatStyle = FlatStyle.Flat
                    lButton2.FlatAppearance.BorderSize = 0
                    lButton2.TabStop = False
                    AddHandler lButton2.Click, AddressOf cmdItemName_Click
                    pPanel.Controls.Add(lButton2)
                    mItemNameList.Add(lButton2)

                End If
                ' The plain button is added to pList last, after its picture and name button were
                ' added to their lists, so all three lists share the same cell index.
                pList.Add(lButton)
            Next
        Next
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("AddButtonToPanel")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Adds the item named in the button's Tag to the order. Taps are ignored in ranking mode
    ''' (miTypeNo &lt; 0).
    ''' </summary>
    Private Sub cmdMenuItem_Click(sender As Object, e As EventArgs) Handles cmdMenuItem.Click
        On Error GoTo ErrHand
        gsTime = Now()
        Dim lsItemName As String
        Dim lButton As Button
        If miTypeNo < 0 Then GoTo ExitPoint
        lButton = TryCast(sender, Button)
        ' Tag holds the ItemName set by the Disp routines. It is passed as the item key to AddOrderTmp.
        lsItemName = lButton.Tag
        ' Hiding the button and disabling the form blocks repeat taps while AddOrderTmp runs.
        ' ExitPoint re-enables both, even after an error.
        lButton.Visible = False
        Me.Enabled = False
        DoEvents()

        fmList.AddOrderTmp(miTypeNo, lsItemName, fgTmp)
ExitPoint:
        On Error Resume Next
        DoEvents()
        lButton.Visible = True
        Me.Enabled = True
        FlashControl(cmdPayCheck, 4)
        Exit Sub
ErrHand:
        ErrorProc("cmdMenuItem_Click")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' The button Tag holds a TypeNo, or the start TypeNo for the paging button. The text decides
    ''' between paging, ranking and showing items.
    ''' </summary>
    Private Sub cmdMenuType_Click(sender As Object, e As EventArgs) Handles cmdMenuType.Click
        On Error GoTo ErrHand
        gsTime = Now()
        Dim lButton As Button
        lButton = TryCast(sender, Button)
        miTypeNo = Val(lButton.Tag)
        msTypeName = lButton.Text
        If lButton.Text = _T("下一頁", "") Or lButton.Text = _T("下頁", "") Then
            DispMENUTYPE(miTypeNo)
        Else
            ' The ranking view sets miTypeNo to -1. That disables item taps and leaves
            ' pnlMenuType.Tag at the previous category.
            If lButton.Text = _T("排行榜", "") Then
                miTypeNo = -1
                DispItemRank("")
            Else
                DispMenuItem(miTypeNo, "", 1)
                ' Stored so cmdNextPage_Click can page through the same category.
                pnlMenuType.Tag = miTypeNo
            End If

        End If
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("cmdMenuType_Click")
        Resume ExitPoint
    End Sub


    ''' <summary>
    ''' Shows one page of items for psTypeNo, in ItemNo order, filling cells in sequence. An item
    ''' shows as picture plus name when &lt;MenuJPG&gt;\&lt;ItemCode&gt;.jpg exists, and as a plain
    ''' button otherwise.
    ''' </summary>
    Private Sub DispMenuItem(psTypeNo As String, psColor As String, piPage As Integer)
        On Error GoTo ErrHand
        Dim lsImgPath As String = getIni("MenuJPG")
        ' A missing image folder turns off image lookup, so every item uses the plain button.
        If Not DirExists(lsImgPath) Then lsImgPath = ""
        WriteLog("ImageFilePath(menuJPG):" & lsImgPath)
        Dim liMax = mItemButtonList.Count
        Dim lRs As FitsRS, lsSQL As String, liCount, liIndex As Integer
        Dim lsBtnText, lsImgFile, lsItemCode As String
        vSQL = "SELECT RNo, ItemNo, ItemName, Remark, Price1, ItemCode FROM MENUITEM"
        vSQL += " WHERE TypeNo = " & psTypeNo
        vSQL += "   AND ItemNo < 900  "
        vSQL += " ORDER BY ItemNo"
        lRs = goFC.Execute(vSQL, 0)
        liIndex = -1
        ' Skips (piPage − 1) × liMax rows. With 30 cells, page 3 moves past 60 rows and starts at
        ' row 61.
        If piPage > 1 Then '加入頁數的功能
            While Not lRs.EOF
                liIndex += 1
                If liIndex >= (piPage - 1) * liMax Then Exit While
                lRs.MoveNext()
            End While
        End If
        liIndex = 0 : lsImgFile = ""
        While Not lRs.EOF
            mItemButtonList.Item(liIndex).Tag = lRs("ItemName")
            mItemNameList.Item(liIndex).Tag = lRs("ItemName")
            lsItemCode = lRs("ItemCode")
            If lsImgPath <> "" Then lsImgFile = AddBackslash(lsImgPath, "\") & lsItemCode & ".jpg"
            lsBtnText = lRs("ItemName") & vbCrLf & "NT$" & lRs("Price1")
            mItemButtonList.Item(liIndex).Text = lsBtnText
            mItemNameList.Item(liIndex).Text = lsBtnText
            If lsImgFile <> "" AndAlso FileExists(lsImgFile) Then
                mItemImageList(liIndex).Load(FSPath(lsImgFile))
                mItemButtonList.Item(liIndex).Visible = False
                mItemImageList.Item(liIndex).Visible = True
                mItemNameList.Item(liIndex).Visible = True
            Else
                WriteLog("ImageFile Error:" & lsImgFile)
                mItemButtonList.Item(liIndex).Visible = True
                mItemImageList.Item(liIndex).Visible = False
                mItemNameList.Item(liIndex).Visible = False
            End If
            liIndex += 1
            lRs.MoveNext()
            ' MoveNext happens before the full-page check, so EOF afterwards tells whether more
            ' items remain.
            If liIndex >= liMax Then Exit While
        End While
        While liIndex < liMax
            mItemButtonList.Item(liIndex).Visible = False
            mItemImageList.Item(liIndex).Visible = False
            mItemNameList.Item(liIndex).Visible = False
            liIndex += 1
        End While
        ' Paging state: more rows keep the button visible and store this page number. A later page
        ' with no more rows stores 0, so the next click shows page 1. Example with 35 items in 30
        ' cells: page 1, then 5 items on page 2, then back to page 1.
        If lRs.EOF Then
            If piPage = 1 Then
                cmdNextPage.Tag = piPage
                cmdNextPage.Visible = False
            Else
                cmdNextPage.Tag = 0
            End If
        Else
            cmdNextPage.Tag = piPage
            cmdNextPage.Visible = True
        End If
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("DispMenuItem")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Places each item in a fixed cell by its ItemNo instead of filling cells in sequence: cell =
    ''' ItemNo − liFrom. Gaps in the numbering leave empty, hidden cells whose Tag is -1.
    ''' </summary>
    Private Sub DispItemByNo(psTypeNo As String, psColor As String, piPage As Integer)
        On Error GoTo ErrHand
        Dim lsImgPath As String = getIni("MenuJPG")
        If Not DirExists(lsImgPath) Then lsImgPath = ""
        Dim liMax = mItemButtonList.Count
        Dim liFrom, liEnd As Integer
        Dim lRs As FitsRS, lsSQL As String, liCount, liNo, liIndex As Integer
        Dim lsItemName, lsBtnText, lsImgFile, lsItemCode, lsImgColor As String
        ' Page 1 with 30 cells covers ItemNo 1–30, and page 2 covers 31–60.
        liFrom = (piPage - 1) * liMax + 1
        liEnd = (piPage) * liMax
        vSQL = "SELECT RNo, ItemNo, ItemName, Remark,ItemCode, ImgFile, Price1 FROM MENUITEM"
        vSQL += " WHERE TypeNo = " & psTypeNo
        vSQL += "   AND ItemNo < 900  "
        vSQL += "   AND ItemNo >= " & liFrom
        ' Also fetches the following page's number range. The first row beyond liEnd stops the
        ' loop without reaching EOF, and that is what shows cmdNextPage.
        vSQL += "   AND ItemNo <= " & (liEnd + liMax)
        vSQL += " ORDER BY ItemNo"
        lRs = goFC.Execute(vSQL, 0)
        cmdNextPage.Visible = False
        For liIndex = 0 To liMax - 1
            mItemButtonList.Item(liIndex).Tag = -1
            mItemButtonList.Item(liIndex).Visible = False
            mItemImageList.Item(liIndex).Visible = False
            mItemNameList.Item(liIndex).Visible = False
        Next
        liIndex = 0 : lsImgFile = ""
        While Not lRs.EOF
            liNo = Val(lRs("ItemNo"))
            lsItemCode = lRs("ItemCode")
            If (lsImgPath <> "") And (lsItemCode <> "") Then
                lsImgFile = AddBackslash(lsImgPath, "\") & lsItemCode & ".jpg"
            End If
            lsImgColor = lRs("ImgFile") & ""
            If liNo > liEnd Then Exit While
            liIndex = liNo - liFrom
            ' The ImgFile column is used as a colour: values starting with &H recolour both the
            ' plain and the name button and switch them to standard style.
            If Mid(lsImgColor, 1, 2) = "&H" Then
                mItemButtonList.Item(liIndex).BackColor = TranlateColor(lsImgColor, Color.AliceBlue, True)
                mItemButtonList.Item(liIndex).FlatStyle = FlatStyle.Standard

                mItemNameList.Item(liIndex).BackColor = TranlateColor(lsImgColor, Color.AliceBlue, True)
                mItemNameList.Item(liIndex).FlatStyle = FlatStyle.Standard
            End If
            mItemButtonList.Item(liIndex).Tag = lRs("ItemName")
            mItemNameList.Item(liIndex).Tag = lRs("ItemName")
            lsBtnText = lRs("ItemName") & vbCrLf & "NT$" & lRs("Price1")
            mItemButtonList.Item(liIndex).Text = lsBtnText
            mItemNameList.Item(liIndex).Text = lsBtnText
            mItemButtonList.Item(liIndex).Visible = True
            ' The plain button is shown first and is swapped for picture and name only when the
            ' image file exists.
            If lsImgFile = "" Then
            ElseIf FileExists(lsImgFile) Then
                mItemImageList(liIndex).Load(lsImgFile)
                mItemImageList.Item(liIndex).Visible = True
                mItemNameList.Item(liIndex).Visible = True
                mItemButtonList.Item(liIndex).Visible = False

            End If
            lRs.MoveNext()
        End While
        If lRs.EOF Then
            cmdNextPage.Visible = False
        Else
            cmdNextPage.Visible = True
        End If
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("DispItemByNo")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Shows the best-selling items in one page, ordered by total quantity ordered across ORDERI
    ''' rows with a positive price. The item price is looked up in MenuItem for each row.
    ''' </summary>
    Private Sub DispItemRank(psColor As String)
        On Error GoTo ErrHand
        Cursor = Cursors.WaitCursor
        DoEvents()
        Dim lsImgPath As String = getIni("MenuJPG")
        If Not DirExists(lsImgPath) Then lsImgPath = ""
        Dim liMax = mItemButtonList.Count
        Dim lRs2 As FitsRS, liCount, liIndex As Integer
        Dim lsItemName, lsBtnText, lsImgFile, lsItemCode, lsTypeNo As String
        vSQL = "SELECT Typeno, ItemName, ItemCode, Sum(Qty) as SumQty "
        vSQL += "  FROM(ORDERI)"
        vSQL += "  Where (Price > 0)"
        vSQL += "  Group By Typeno, ItemName, ItemCode"
        vSQL += "  Order By Sum(Qty) Desc"
        Dim lRs As FitsRS = goFC.Execute(vSQL, 0)
        liIndex = 0 : lsImgFile = ""
        While Not lRs.EOF
            ' The picture Tag keeps the row's TypeNo, and the plain and name buttons keep the item
            ' name.
            lsTypeNo = lRs("TypeNo") : mItemImageList(liIndex).Tag = lsTypeNo
            lsItemName = lRs("ItemName") : mItemButtonList(liIndex).Tag = lsItemName
            mItemNameList.Item(liIndex).Tag = lRs("ItemName")
            lsItemCode = lRs("ItemCode")
            If lsImgPath <> "" Then lsImgFile = AddBackslash(lsImgPath, "\") & lsItemCode & ".jpg"
            vSQL = "Select * From MenuItem Where TypeNo = " & lsTypeNo
            vSQL += " And ItemName = " & QuotStr(lsItemName, False)
            lRs2 = goFC.Execute(vSQL, 0)
            ' Items no longer in MenuItem show only their name, without a price.
            If lRs2.EOF Then
                lsBtnText = lsItemName
            Else
                lsBtnText = lsItemName & vbCrLf & "NT$" & lRs2("Price1")
            End If
            mItemButtonList.Item(liIndex).Text = lsBtnText
            mItemNameList.Item(liIndex).Text = lsBtnText
            If lsImgFile = "" OrElse Not FileExists(lsImgFile) Then
                mItemButtonList.Item(liIndex).Visible = True
                mItemImageList(liIndex).Visible = False
                mItemNameList(liIndex).Visible = False
            Else
                mItemImageList(liIndex).Load(FSPath(lsImgFile))
                mItemButtonList.Item(liIndex).Visible = False
                mItemImageList(liIndex).Visible = True
                mItemNameList(liIndex).Visible = True
            End If
            liIndex += 1
            ' Stops after the last cell, before MoveNext, so only the top liMax items are read.
            If liIndex >= liMax Then Exit While
            lRs.MoveNext()
        End While
        While liIndex < liMax
            mItemButtonList.Item(liIndex).Visible = False
            mItemImageList.Item(liIndex).Visible = False
            mItemNameList(liIndex).Visible = False
            liIndex += 1
        End While
        ' Ranking has a single page, so paging is hidden.
        cmdNextPage.Visible = False
ExitPoint:
        On Error Resume Next
        Cursor = Cursors.Default
        Exit Sub
ErrHand:
        ErrorProc("DispItemRank")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Loads display parameters. The font sizes are fixed at 13 for categories and 14 for items.
    ''' </summary>
    Public Sub initParamReg()
        On Error GoTo ErrHand
        ' Writes PrintCheck58mm = Y to the per-user VB application-settings store under AP7/KP on
        ' every start.
        SaveSetting("AP7", "KP", "PrintCheck58mm", "Y")
        ' When GetParamValue reports the parameter, its value is upper-cased. Otherwise the
        ' default "N" is used.
        If goFC.GetParamValue("DispItemByNo", mvDispItemByNo) Then

            mvDispItemByNo = UCase(mvDispItemByNo)
        Else
            mvDispItemByNo = "N"
        End If
        mvMenuTypeFontSize = 13
        mvMenuItemFontSize = 14

        If goFC.GetParamValue("DiscountRound", mvDiscountRound) Then
            mvDiscountRound = UCase(mvDiscountRound)
        Else
            mvDiscountRound = ""
        End If
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("initParamReg")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Returns False when the primary data file has reached the limit. piMaxDBSize is in GB and is
    ''' compared in MB. Uses goFC unless a connection is passed in.
    ''' </summary>
    Function CheckDBSize(Optional piMaxDBSize As Decimal = 1.2, Optional pCnt As ADODB.Connection = Nothing)
        On Error GoTo ErrHand
        ' The default of 1.2 gives a limit of 1228.8 MB.
        Dim liMax As Decimal = piMaxDBSize * 1024, lRetVal As Decimal
        Dim lCnt As ADODB.Connection, lRs As ADODB.Recordset, lSize As Decimal
        lCnt = Nothing
        If pCnt Is Nothing Then
            lCnt = goFC
        Else
            lCnt = pCnt
        End If
        ' sysfiles size is counted in 8 KB pages, so size × 8 / 1024 gives MB. For example,
        ' 160,000 pages is 1250 MB, which is over the default limit. Only the first returned row
        ' is read.
        vSQL = " select (size * 8 / 1024 ) as dbsize from dbo.sysfiles where groupid = 1"
        lRs = lCnt.Execute(vSQL)
        lSize = 0
        If lRs.EOF Then
            lSize = 0
        Else
            lSize = Val(lRs(0).Value & "")
        End If
        ' An error leaves through ExitPoint without this result being set.
        If lSize >= liMax Then
            Return False
        End If
        Return True
ExitPoint:
        On Error Resume Next
        Exit Function
ErrHand:
        ErrorSave("CheckDBSize", "")
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Opens the checkout on fmList. Afterwards the pay button is shown again and the message form
    ''' hidden, whatever the outcome.
    ''' </summary>
    Private Sub cmdPayCheck_Click(sender As Object, e As EventArgs) Handles cmdPayCheck.Click
        On Error GoTo ErrHand
        fmList.ShowCheck()
ExitPoint:
        On Error Resume Next
        cmdPayCheck.Visible = True
        fmAvmMsg.Hide()
        Exit Sub
ErrHand:
        ErrorProc("cmdPayCheck_Click")
        Resume ExitPoint
    End Sub

    Private Sub cmdNextPage_Click(sender As Object, e As EventArgs) Handles cmdNextPage.Click
        gsTime = Now()
        On Error GoTo ErrHand
        Dim liPage As Integer
        Dim lsTypeNo As String
        lsTypeNo = pnlMenuType.Tag
        ' The stored page number plus one. A stored 0 means the last page was shown, so this gives
        ' page 1.
        liPage = Val(cmdNextPage.Tag)
        liPage += 1
        DispMenuItem(lsTypeNo, "", liPage)
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("cmdNextPage_Click")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Compares the seconds since the last gsTime stamp with giTimeOut, but only while gTimeEnable
    ''' is set.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        On Error GoTo ErrHand
        If gTimeEnable = False Then
            Exit Sub
        Else
            If DateDiff("s", gsTime, Now()) > giTimeOut Then
            End If
        End If
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorSave("Timer2_Tick", "")
        Resume ExitPoint
    End Sub

    Private Sub cmdClearAll_Click(sender As Object, e As EventArgs) Handles cmdClearAll.Click
        On Error GoTo ErrHand
        ' Clears the whole order shown in fgTmp.
        fmList.ClearWorkData(fgTmp)
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("cmdClearAll_Click")
        Resume ExitPoint
    End Sub

    Private Sub cmdClearItem_Click(sender As Object, e As EventArgs) Handles cmdClearItem.Click
        On Error GoTo ErrHand
        gsTime = Now()
        fmList.ClearOrderItem()
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("cmdClearItem_Click")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Asks for a note on the selected order row. Row 0 is the header, so a row below 1 means
    ''' nothing is selected.
    ''' </summary>
    Private Sub cmdItemNote_Click(sender As Object, e As EventArgs) Handles cmdItemNote.Click
        On Error GoTo ErrHand
        Dim liRow As Integer, lsMsg As String = ""
        gsTime = Now()
        liRow = fmList.getFGTmpRow()
        If liRow < 1 Then
            Exit Sub
        Else
            ' Only a True result from the note form passes the text in lsMsg to SetItemNote.
            If fmItemNote.ShowForm(miTypeNo, lsMsg, "", "") = False Then
                GoTo ExitPoint
            Else
                fmList.SetItemNote(lsMsg)
            End If
        End If
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("cmdItemNote_Click")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' A tap on an item picture orders the item. Its index in mItemImageList locates the matching
    ''' plain button, whose Tag gives the item name.
    ''' </summary>
    Private Sub picItemImg_Click(sender As Object, e As EventArgs) Handles picItemImg.Click
        On Error GoTo ErrHand
        gsTime = Now()
        Dim lsItemName As String, lButton As Button, lButton2 As Button, liRow As Integer, lPic As PictureBox
        If miTypeNo < 0 Then GoTo ExitPoint
        lPic = TryCast(sender, PictureBox)
        liRow = mItemImageList.IndexOf(lPic)
        lButton = mItemButtonList.Item(liRow)
        lsItemName = lButton.Tag
        lButton2 = mItemNameList.Item(liRow)
        ' All three controls of the cell are hidden during the add. Only the picture and name are
        ' shown again, because a cell with a picture keeps its plain button hidden.
        lButton.Visible = False : lPic.Visible = False : lButton2.Visible = False
        Me.Enabled = False
        DoEvents()
        fmList.AddOrderTmp(miTypeNo, lsItemName, fgTmp)
ExitPoint:
        On Error Resume Next
        DoEvents()
        lPic.Visible = True : lButton2.Visible = True
        Me.Enabled = True
        FlashControl(cmdPayCheck, 4)
        Exit Sub
ErrHand:
        ErrorProc("picItemImg_Click")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Same as picItemImg_Click, but the cell is located through the tapped name button's index in
    ''' mItemNameList.
    ''' </summary>
    Private Sub cmdItemName_Click(sender As Object, e As EventArgs) Handles cmdItemName.Click
        gsTime = Now()
        On Error GoTo ErrHand
        Dim lsItemName As String, lButton As Button, lButton2 As Button, liRow As Integer, lPic As PictureBox
        If miTypeNo < 0 Then GoTo ExitPoint
        lButton2 = TryCast(sender, Button)
        liRow = mItemNameList.IndexOf(lButton2)
        lButton = mItemButtonList.Item(liRow)
        lPic = mItemImageList.Item(liRow)
        lsItemName = lButton.Tag

        lButton.Visible = False : lButton2.Visible = False : lPic.Visible = False
        Me.Enabled = False
        DoEvents()
        fmList.AddOrderTmp(miTypeNo, lsItemName, fgTmp)
ExitPoint:
        On Error Resume Next
        DoEvents()
        lPic.Visible = True : lButton2.Visible = True
        Me.Enabled = True
        FlashControl(cmdPayCheck, 4)
        Exit Sub
ErrHand:
        ErrorProc("cmdItemName_Click")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Mobile-payment checkout: confirm the total, scan the payment code, send it through ProcCTK,
    ''' and on success mark the order as paid by type "2".
    ''' </summary>
    Private Sub cmdLinePay_Click(sender As Object, e As EventArgs) Handles cmdLinePay.Click
        On Error GoTo ErrHand
        Dim liTotal As Integer = fmList.getTotal()
        If liTotal < 1 Then GoTo ExitPoint
        ' Both pay buttons are hidden to prevent a second payment while this runs. ExitPoint shows
        ' them again.
        cmdLinePay.Visible = False : cmdPayCheck.Visible = False
        ' Stops the idle timeout check while the customer is paying.
        gTimeEnable = False
        DoEvents()
        ' When invoice printing is on, the invoice setup must be confirmed first, or the payment
        ' is abandoned.
        If gbPrintInv = True Then
            If fmSetInvoice.ShowForm(gsBNo) = False Then GoTo ExitPoint
        End If
        Dim lsMsg As String = "本次點單共計" & liTotal & "元" & vbCrLf
        lsMsg += "請使用手機準備好LINE付款條碼後" & vbCrLf & "按[確定], 進行LinePay付款"
        Dim lbRet As Boolean
        lbRet = fmAvmMsg.ShowWait(lsMsg, False)
        If lbRet = False Then GoTo ExitPoint
        Dim lCTK As UDT_CTK
        Dim lsTKNo As String = ""
        Dim tRet = frmANumKey.ShowInput2(lsTKNo, "請掃瞄輸入LinePay付款條碼", "")
        If tRet = False Then GoTo ExitPoint
        ' The request is "label,total,code". For example, a 180 total and scanned code X give
        ' "餐飲費,180,X".
        lCTK.TKAPID = "LPAY"
        lCTK.TxnType = "PAYMENT"
        lCTK.CTK_Request = "餐飲費," & liTotal & "," & lsTKNo
        lCTK.TxnAmt = liTotal
        lCTK.TKNo = lsTKNo
        ' On failure the error is shown on fmList and in a message box, and the order is left
        ' unpaid.
        If ProcCTK(lCTK, False) = False Then
            lsMsg = "LINEPAY付款失敗:" & lCTK.ErrorMsg & vbCrLf & "請重試或以現金付款!"
            WriteLog("ProcCTK失敗:" & lsMsg, gLOGFile)
            fmList.ShowMsg(lsMsg)
            fmAvmMsg.ShowWait(lsMsg, True)
            GoTo ExitPoint
        End If
        lsMsg = "扣款完成, 請取帳單"
        fmList.ShowMsg(lsMsg)
        fmAvmMsg.ShowMsg(lsMsg, 0)
        DoEvents()
        ' A successful payment zeroes the ACCEPT_, PAY_, IN_ and OUT_ counters on fmList and sets
        ' PAY_TYPE to "2".
        fmList.ACCEPT_BILL = 0
        fmList.ACCEPT_COIN = 0
        fmList.PAY_BILL = 0
        fmList.PAY_COIN = 0
        fmList.IN_01 = 0
        fmList.IN_05 = 0
        fmList.IN_10 = 0
        fmList.IN_50 = 0
        fmList.OUT_01 = 0

        fmList.OUT_05 = 0
        fmList.OUT_10 = 0
        fmList.OUT_50 = 0
        fmList.PAY_TYPE = "2"
ExitPoint:
        On Error Resume Next
        cmdLinePay.Visible = True : cmdPayCheck.Visible = True
        fmAvmMsg.Hide()
        Exit Sub
ErrHand:
        ErrorProc("cmdLinePay_Click")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Base height of fgTmp, shared by fgTmp_Click and cmdUpDown_Click. 0 means not captured yet.
    ''' </summary>
    Private mkTmpHeight As Integer = 0
    Private Sub fgTmp_Click(sender As Object, e As EventArgs) Handles fgTmp.Click
        On Error GoTo ErrHand
        ' The base height is captured on the first click of this handler or cmdUpDown_Click.
        If mkTmpHeight = 0 Then
            mkTmpHeight = fgTmp.Height
        End If
        If fgTmp.Height = mkTmpHeight Then
            ' Expanding to three times the height while moving the top up by twice the base keeps
            ' the bottom edge fixed. Example: base 100 and top 500 give top 300, height 300 and
            ' bottom 600. The else branch undoes this exactly.
            fgTmp.Top = fgTmp.Top - mkTmpHeight * 2
            fgTmp.Height = mkTmpHeight * 3
        Else
            fgTmp.Height = mkTmpHeight
            fgTmp.Top = fgTmp.Top + mkTmpHeight * 2
        End If
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("fgTmp_Click")
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Same toggle as fgTmp_Click, with the same captured base height.
    ''' </summary>
    Private Sub cmdUpDown_Click(sender As Object, e As EventArgs) Handles cmdUpDown.Click
        On Error GoTo ErrHand
        If mkTmpHeight = 0 Then
            mkTmpHeight = fgTmp.Height
        End If
        If fgTmp.Height = mkTmpHeight Then
            fgTmp.Top = fgTmp.Top - mkTmpHeight * 2
            fgTmp.Height = mkTmpHeight * 3
        Else
            fgTmp.Height = mkTmpHeight
            fgTmp.Top = fgTmp.Top + mkTmpHeight * 2
        End If
ExitPoint:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("cmdUpDown_Click")
        Resume ExitPoint
    End Sub
End Class
