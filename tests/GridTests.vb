Public Class GridTests
    ' The row bookkeeping OrderItem.AddOrderTmp, S1Set.OutputOrder and fmList.ClearOrderItem rely on.

    Private Class TestGrid
        Inherits C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Sub Press(y As Integer)
            OnMouseDown(New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 5, y, 0))
        End Sub
    End Class

    Private Shared Function NewGrid(cols As Integer) As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Dim g As New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        g.Cols = cols : g.Rows = 1
        Return g
    End Function

    <Fact>
    Public Sub AddItemAppendsOrInsertsTabFieldsAndRemoveItemShifts()
        Dim g = NewGrid(3)
        g.AddItem("1" & vbTab & "Set" & vbTab & "S1")
        g.AddItem("2" & vbTab & "Tea" & vbTab & "S2" & vbTab & "dropped")
        Assert.Equal(3, g.Rows)
        Assert.Equal("Tea", g(2, 1))
        g.AddItem("x" & vbTab & "Soup", 1)
        Assert.Equal(4, g.Rows)
        Assert.Equal("Soup", g.Item(1, 1))
        Assert.Equal("Set", g(2, 1))
        Assert.Equal("", g(1, 2))

        ' ClearOrderItem: remove at the current row, the next row moves up into it.
        g.Row = 2
        g.RemoveItem(2)
        Assert.Equal(3, g.Rows)
        Assert.Equal("S2", g(2, 2))
        g.RemoveItem(2)
        Assert.Equal(1, g.Row)
        g.Item(1, 0) = 1
        Assert.Equal(1, g(1, 0))
    End Sub

    <Fact>
    Public Sub RowsShrinksAndGrows()
        Dim g = NewGrid(2)
        g.AddItem("a" & vbTab & "b")
        g.AddItem("c" & vbTab & "d")
        g.Row = 2
        g.Rows = 1
        Assert.Equal(0, g.Row)
        g.Rows = 2
        Assert.Equal("", g(1, 0))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() g(2, 0))
    End Sub

    <Fact>
    Public Sub TopRowBringsTheLastRowIntoViewAndClickSelectsTheRowUnderTheMouse()
        Dim g As New TestGrid With {.RowHeightMin = 20, .Height = 100}
        g.Cols = 1 : g.Rows = 1
        For i = 1 To 10
            g.AddItem(CStr(i))
        Next
        Assert.True(g.RowIsVisible(1))
        Assert.False(g.RowIsVisible(10))
        g.TopRow = g.Rows - 1
        Assert.True(g.RowIsVisible(10))
        Assert.True(g.RowIsVisible(7))
        Assert.False(g.RowIsVisible(6))
        g.Press(25)
        Assert.Equal(7, g.Row)
        g.Press(5)
        Assert.Equal(7, g.Row)
    End Sub

    <Fact>
    Public Sub HiddenColumnsTakeNoSpaceTheLastColumnExtendsAndBackColourFollowsItsRow()
        Dim g = NewGrid(3)
        g.FixedCols = 0
        g.Size = New Drawing.Size(200, 60)
        g.RowHeightMin = 30
        g.GridLines = C1.Win.C1FlexGrid.Classic.GridStyleSettings.flexGridNone
        g.AddItem("") : g.AddItem("")
        g.ColWidth(0) = 50 : g.ColWidth(1) = 50 : g.ColWidth(2) = 50
        g.ColHidden(1) = True
        g.ExtendLastCol = True
        g.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, 2, 0) = Drawing.Color.Red
        g.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, 2, 1, 2, 2) = Drawing.Color.Blue
        g.RemoveItem(1)
        Using bmp As New Drawing.Bitmap(200, 60)
            g.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, 200, 60))
            Assert.Equal(Drawing.Color.Red.ToArgb, bmp.GetPixel(25, 45).ToArgb)
            Assert.Equal(Drawing.Color.Blue.ToArgb, bmp.GetPixel(75, 45).ToArgb)
            Assert.Equal(Drawing.Color.Blue.ToArgb, bmp.GetPixel(190, 45).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub FitsGridLoadsARecordSetUnderItsHeaderAndReadsByName()
        Dim lFC As New FitsConnection(TestCntStr(NewTestDb()))
        lFC.Execute("INSERT INTO TBLAREA (AreaNo, AreaName) VALUES (1, '內用')")
        lFC.Execute("INSERT INTO TBLAREA (AreaNo) VALUES (2)")
        Dim g As New FitsGrid(NewGrid(10))
        g.FormatString = "<區號"
        g.Rows = 1
        g.LoadRecordSet(lFC.Execute("SELECT AreaNo, AreaName FROM TBLAREA ORDER BY AreaNo"))
        Assert.Equal(2, g.LastRow)
        Assert.Equal(1, g.LastCol)
        Assert.Equal("區號", g(0, 0))
        Assert.Equal("內用", g(1, "areaname"))
        Assert.Equal("2", g(2, 0))
        Assert.Equal("", g(2, "AreaName"))
        Assert.Equal("AreaName", g.ColumnName(1))
    End Sub
End Class
