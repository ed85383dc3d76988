''' <summary>
''' Edits existing figures through the same Harness: selecting by click, Ctrl, PageDown, area and
''' menus; dragging figures and their point handles; and running the menu commands that delete,
''' reorder, fix, connect, slice and convert figures. Handle sends mouse events straight to a handle
''' label, converting a sheet point into that label's pixels with the same zoom and offset mapping
''' the drawing tests use. Sel, SelPoints and Pts trim the form's arrays to their live counts so
''' assertions compare only the used entries. Many expected numbers follow the sheet's right edge at
''' 400, and resized boxes come out at multiples of 10.
''' </summary>
Public Class EditTests

    ''' <summary>Sends a mouse event to point handle idx at sheet point (x, y), in the label's own coordinates.</summary>
    Private Shared Sub Handle(ByVal h As Harness, ByVal idx As Integer, ByVal kind As String, ByVal x As Single, ByVal y As Single)
        Dim lbl As Label = CType(h.GetF("lblPlace"), Label())(idx)
        Dim zm As Single = CSng(h.GetF("zmpower"))
        Dim ofs As Point = CType(h.GetF("picOffset"), Point)
        ' The pixel position is computed relative to the label because mouse event coordinates are
        ' in the receiving control's client space; for example, at zoom 1 a label at (95, 95) with
        ' zero offset receives sheet point (100, 100) as (5, 5).
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, CInt(x * zm) + ofs.X - lbl.Left, CInt(y * zm) + ofs.Y - lbl.Top, 0)
        ' The protected OnMouseDown, OnMouseMove or OnMouseUp is picked by name and invoked by
        ' reflection, then DoEvents lets any follow-up messages run.
        GetType(Control).GetMethod("OnMouse" & kind, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lbl, New Object() {e})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A drag is a single Move between Down and Up. Giving the same start and end point makes it a
    ''' plain click on the handle, which is how the tests pick or toggle points.
    ''' </summary>
    Private Shared Sub DragHandle(ByVal h As Harness, ByVal idx As Integer, ByVal x0 As Single, ByVal y0 As Single, ByVal x1 As Single, ByVal y1 As Single)
        Handle(h, idx, "Down", x0, y0)
        Handle(h, idx, "Move", x1, y1)
        Handle(h, idx, "Up", x1, y1)
    End Sub

    ''' <summary>Draws a line through the points (x, y), with Ctrl held for the passing ones.</summary>
    Private Shared Sub DrawLine(ByVal h As Harness, ParamArray xy() As Single)
        h.F.radModeLine.Checked = True
        For i As Integer = 0 To xy.Length - 1 Step 2
            ' Ctrl is down only for the interior points. For three points, xy has 6 entries, so i
            ' = 0 and i = 4 are plain clicks and only i = 2 is a passing point; the last call
            ' leaves Ctrl released.
            h.Key(Keys.ControlKey, i > 0 And i < xy.Length - 2)
            h.Click(xy(i), xy(i + 1))
        Next
        ' Switching back to area mode makes later clicks select figures instead of drawing.
        h.F.radModeArea.Checked = True
    End Sub

    Private Shared Function Sel(ByVal h As Harness) As Integer()
        Dim s() As Integer = CType(h.GetF("Sel"), Integer())
        ' ReDim Preserve allocates a new array, so the form's own Sel array is not shortened; a
        ' SelNum of 0 gives an empty array.
        ReDim Preserve s(h.SelNum - 1)
        Return s
    End Function

    Private Shared Function SelPoints(ByVal h As Harness) As Integer()
        Dim s() As Integer = CType(h.GetF("selPoint"), Integer())
        ReDim Preserve s(CInt(h.GetF("selPointNum")) - 1)
        Return s
    End Function

    Private Shared Function Pts(ByVal f As clsFigure) As PointF()
        ' The clone keeps the figure's P array untouched when it is trimmed to PNum.
        Dim p() As PointF = CType(f.P.Clone(), PointF())
        ReDim Preserve p(f.PNum - 1)
        Return p
    End Function

    Private Shared Function Sorted(ByVal a() As Integer) As Integer()
        ' Sorts in place and returns the same array, for selections whose order is not fixed.
        Array.Sort(a)
        Return a
    End Function

    <Fact>
    Public Sub SelectByClickCtrlPageDownAreaAndAll()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 20, 120, 100)
            h.DrawBox(h.F.radModeRectangle, 60, 60, 160, 140)
            h.DrawBox(h.F.radModeRectangle, 250, 200, 300, 250)
            ' Only the second rectangle (60 to 160, 60 to 140) contains (140, 120).
            h.Click(140, 120)
            Assert.Equal({1}, Sel(h))
            h.Key(Keys.PageDown, True)
            ' (80, 80) lies in both of the first two rectangles; with PageDown held, the click is
            ' expected to select figure 0, the earlier one, instead of figure 1.
            h.Click(80, 80)
            h.Key(Keys.PageDown, False)
            Assert.Equal({0}, Sel(h))
            h.Key(Keys.ControlKey, True)
            h.Click(270, 220)
            h.Key(Keys.ControlKey, False)
            ' Ctrl adds the third rectangle in front of the existing selection, so the newest
            ' selected figure comes first.
            Assert.Equal({2, 0}, Sel(h))
            h.Click(350, 50)
            Assert.Equal(0, h.SelNum)
            h.Click(10, 10)
            ' These two clicks span (10, 10) to (170, 150), which encloses the first two
            ' rectangles but not the third.
            h.Click(170, 150)
            Assert.Equal({0, 1}, Sorted(Sel(h)))
            h.F.mnuAll.PerformClick()
            Assert.Equal(3, h.SelNum)
        End Using
    End Sub

    <Fact>
    Public Sub OpenLineIsHitOnlyNearIt()
        Using h As New Harness()
            DrawLine(h, 100, 100, 200, 200, 300, 100)
            ' (200, 170) lies between the two arms of the open V but 30 units from the nearest
            ' point of the line, so an open line is hit only near its segments.
            h.Click(200, 170)
            Assert.Equal(0, h.SelNum)
            h.Click(150, 150)
            Assert.Equal(1, h.SelNum)
        End Using
    End Sub

    <Fact>
    Public Sub CtrlClickOnTheOnlySelectedFigureDisablesSelectionCommands()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            h.Click(70, 50)
            h.Key(Keys.ControlKey, True) : h.Click(70, 50) : h.Key(Keys.ControlKey, False)
            Assert.Equal(0, h.SelNum)
            ' Once the Ctrl click removes the only selected figure, the commands that need a
            ' selection must all be disabled.
            Assert.False(h.F.mnuGroup.Enabled Or h.F.mnuOrder.Enabled Or h.F.mnuCut.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub MoveByDragStopsAtSheetEdgeUnlessShift()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            h.Click(70, 50)
            h.Drag(70, 50, 100, 90)
            ' Dragging by (30, 40) moves the corner from (20, 30) to (50, 70).
            Assert.Equal(New PointF(50, 70), h.Figs(0).O)
            h.Drag(100, 90, 390, 90)
            ' A further 290 to the right would put the 100-wide rectangle at 340 to 440; it stops
            ' with its right side at the sheet edge 400, so O.X is 300.
            Assert.Equal(New PointF(300, 70), h.Figs(0).O)
            h.Key(Keys.ShiftKey, True)
            h.Drag(350, 90, 390, 90)
            h.Key(Keys.ShiftKey, False)
            ' With Shift held, the same kind of drag goes past the edge: 300 + 40 = 340.
            Assert.Equal(New PointF(340, 70), h.Figs(0).O)
        End Using
    End Sub

    <Fact>
    Public Sub PointHandlesDragInsertSelectAllDelete()
        Using h As New Harness()
            DrawLine(h, 100, 100, 200, 100)
            h.F.mnuAll.PerformClick()
            DragHandle(h, 1, 200, 100, 250, 150)
            Assert.Equal({New PointF(100, 100), New PointF(250, 150)}, Pts(h.Figs(0)))
            h.Key(Keys.ControlKey, True)
            ' A Ctrl drag on handle 1 inserts the dropped point at index 1 and shifts the old
            ' point to index 2.
            DragHandle(h, 1, 250, 150, 300, 100)
            h.Key(Keys.ControlKey, False)
            Assert.Equal({New PointF(100, 100), New PointF(300, 100), New PointF(250, 150)}, Pts(h.Figs(0)))
            h.F.mnuAllPnt.PerformClick()
            Assert.Equal({0, 1, 2}, SelPoints(h))
            ' With every point selected, deleting leaves all 3 points in place.
            h.F.mnuDeletePnt.PerformClick()
            Assert.Equal(3, h.Figs(0).PNum)
            h.Key(Keys.ControlKey, True)
            ' Zero-length Ctrl clicks on handles 0 and 1 remove them from the point selection,
            ' leaving only point 2 to delete.
            DragHandle(h, 0, 100, 100, 100, 100)
            DragHandle(h, 1, 300, 100, 300, 100)
            h.Key(Keys.ControlKey, False)
            Assert.Equal({2}, SelPoints(h))
            h.F.mnuDeletePnt.PerformClick()
            Assert.Equal({New PointF(100, 100), New PointF(300, 100)}, Pts(h.Figs(0)))
        End Using
    End Sub

    <Fact>
    Public Sub DeletingTwoSelectedPointsKeepsTheOthers()
        Using h As New Harness()
            DrawLine(h, 100, 100, 200, 100, 200, 200, 100, 200)
            h.F.mnuAll.PerformClick()
            h.F.mnuAllPnt.PerformClick()
            h.Key(Keys.ControlKey, True)
            ' These clicks remove points 1 and 2 from the full selection, so points 0 and 3 are
            ' deleted and the two middle points stay.
            DragHandle(h, 1, 200, 100, 200, 100)
            DragHandle(h, 2, 200, 200, 200, 200)
            h.Key(Keys.ControlKey, False)
            h.F.mnuDeletePnt.PerformClick()
            Assert.Equal({New PointF(200, 100), New PointF(200, 200)}, Pts(h.Figs(0)))
        End Using
    End Sub

    <Fact>
    Public Sub BoxHandlesResizeWithOppositeSideFixed()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 100, 100, 200, 180)
            h.Click(150, 140)
            ' Handle 4 starts at the bottom-right corner. The drop at (243, 226) lands at (240,
            ' 230), the nearest multiples of 10, giving sides of 140 and 130 while O stays fixed.
            DragHandle(h, 4, 200, 180, 243, 226)
            Dim f As clsFigure = h.Figs(0)
            Assert.Equal({New PointF(100, 100), New PointF(140, 0), New PointF(0, 130)}, {f.O, f.U, f.V})
            ' Moving handle 0, the top-left corner, to (128, 119) gives (130, 120); the opposite
            ' corner stays at (240, 230), so both sides become 110.
            DragHandle(h, 0, 100, 100, 128, 119)
            f = h.Figs(0)
            Assert.Equal({New PointF(130, 120), New PointF(110, 0), New PointF(0, 110)}, {f.O, f.U, f.V})
            ' Handle 3 is on the right side, so only x moves: 262 becomes 260, and U.X is 260 -
            ' 130 = 130; the y of 300 is ignored.
            DragHandle(h, 3, 240, 175, 262, 300)
            f = h.Figs(0)
            Assert.Equal({New PointF(130, 120), New PointF(130, 0), New PointF(0, 110)}, {f.O, f.U, f.V})
            ' Handle 5 is on the bottom side, so only y counts: V.Y is 200 - 120 = 80.
            DragHandle(h, 5, 195, 230, 0, 200)
            f = h.Figs(0)
            Assert.Equal({New PointF(130, 120), New PointF(130, 0), New PointF(0, 80)}, {f.O, f.U, f.V})
            ' The drop at x 450 stops at the sheet edge 400, so U.X is 400 - 130 = 270.
            DragHandle(h, 3, 260, 160, 450, 160)
            f = h.Figs(0)
            Assert.Equal({New PointF(130, 120), New PointF(270, 0), New PointF(0, 80)}, {f.O, f.U, f.V})
            ' Handle 6, the bottom-left corner, is dragged right to 390, so O.X is 390 and the
            ' width is 400 - 390 = 10. Its y of 20 is above the top at 120, so the height ends at
            ' the minimum of 1.
            DragHandle(h, 6, 130, 200, 390, 20)
            f = h.Figs(0)
            Assert.Equal({New PointF(390, 120), New PointF(10, 0), New PointF(0, 1)}, {f.O, f.U, f.V})
        End Using
    End Sub

    <Fact>
    Public Sub PointDialogMovesCorner()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 100, 100, 200, 180)
            h.Click(150, 140)
            ' Clicking handle 0 makes it the point the point dialog reads and edits.
            DragHandle(h, 0, 100, 100, 100, 100)
            Harness.OnDialog(Of frmPoint)(Sub(d)
                                              Assert.Equal("100", d.cboPosX.Text)
                                              d.cboPosX.Text = "50"
                                              d.cboPosY.Text = "60"
                                              d.btnOK.PerformClick()
                                          End Sub)
            h.F.mnuPnt.PerformClick()
            Dim f As clsFigure = h.Figs(0)
            ' The moved corner is (50, 60) and the opposite corner stays at (200, 180), so the
            ' sides are 150 and 120.
            Assert.Equal({New PointF(50, 60), New PointF(150, 0), New PointF(0, 120)}, {f.O, f.U, f.V})
        End Using
    End Sub

    <Fact>
    Public Sub DeleteSelectedKeepsGroupAfterIt()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 10, 10, 50, 50)
            h.DrawBox(h.F.radModeRectangle, 100, 10, 150, 50)
            h.DrawBox(h.F.radModeRectangle, 200, 10, 250, 50)
            h.DrawBox(h.F.radModeRectangle, 300, 10, 350, 50)
            h.Click(220, 30)
            h.Key(Keys.ControlKey, True)
            h.Click(320, 30)
            h.Key(Keys.ControlKey, False)
            ' Figures 2 and 3 are grouped; deleting figure 1 before them moves the group down to
            ' indexes 1 and 2, and Parts must reflect that.
            h.F.mnuGroupN.PerformClick()
            h.Click(120, 30)
            h.F.mnuDelete.PerformClick()
            Assert.Equal({10.0F, 200.0F, 300.0F}, Array.ConvertAll(h.Figs, Function(f) f.O.X))
            Assert.Equal("[1,2]", h.Parts())
        End Using
    End Sub

    <Fact>
    Public Sub OrderFrontAndBack()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 10, 10, 50, 50)
            h.DrawBox(h.F.radModeRectangle, 100, 10, 150, 50)
            h.DrawBox(h.F.radModeRectangle, 200, 10, 250, 50)
            h.Click(30, 30)
            h.F.mnuOrderFront.PerformClick()
            ' Bringing figure 0 to the front moves it to the last index, and the selection follows
            ' it to index 2.
            Assert.Equal({100.0F, 200.0F, 10.0F}, Array.ConvertAll(h.Figs, Function(f) f.O.X))
            Assert.Equal({2}, Sel(h))
            h.Click(220, 30)
            ' The selected figure, now at index 1, goes to the back at index 0.
            h.F.mnuOrderBack.PerformClick()
            Assert.Equal({200.0F, 100.0F, 10.0F}, Array.ConvertAll(h.Figs, Function(f) f.O.X))
            Assert.Equal({0}, Sel(h))
        End Using
    End Sub

    <Fact>
    Public Sub FixSelectedAllUnfixAndSwap()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 10, 10, 50, 50)
            h.DrawBox(h.F.radModeRectangle, 100, 10, 150, 50)
            h.Click(30, 30)
            ' The menu sets Layer 1 on the selected figure, and such a figure can no longer be
            ' picked by clicking.
            h.F.mnuStaticN.PerformClick()
            Assert.Equal({CByte(1), CByte(0)}, Array.ConvertAll(h.Figs, Function(f) f.Layer))
            h.Click(30, 30)
            Assert.Equal(0, h.SelNum)
            ' This swaps every figure's layer, 1 to 0 and 0 to 1.
            h.F.mnuStaticE.PerformClick()
            Assert.Equal({CByte(0), CByte(1)}, Array.ConvertAll(h.Figs, Function(f) f.Layer))
            h.F.mnuStaticA.PerformClick()
            Assert.Equal({CByte(1), CByte(1)}, Array.ConvertAll(h.Figs, Function(f) f.Layer))
            h.F.mnuStaticU.PerformClick()
            Assert.Equal({CByte(0), CByte(0)}, Array.ConvertAll(h.Figs, Function(f) f.Layer))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectSliceAndConvertToLines()
        Using h As New Harness()
            DrawLine(h, 100, 100, 200, 100)
            DrawLine(h, 200, 200, 200, 100)
            h.F.mnuAll.PerformClick()
            DragHandle(h, 1, 200, 100, 200, 100)
            ' The two lines share the endpoint (200, 100). Connecting keeps that point once in the
            ' middle and reverses the second line so it runs on to (200, 200).
            h.F.mnuConnectPnt.PerformClick()
            Dim f As clsFigure = Assert.Single(h.Figs)
            Assert.Equal({New PointF(100, 100), New PointF(200, 100), New PointF(200, 200)}, Pts(f))
            h.F.mnuAll.PerformClick()
            DragHandle(h, 1, 200, 100, 200, 100)
            ' Slicing at point 1 splits the line there, and both halves keep the slice point.
            h.F.mnuSlicePnt.PerformClick()
            Assert.Equal({New PointF(100, 100), New PointF(200, 100)}, Pts(h.Figs(0)))
            Assert.Equal({New PointF(200, 100), New PointF(200, 200)}, Pts(h.Figs(1)))
            h.DrawBox(h.F.radModeRectangle, 250, 250, 300, 280)
            h.Click(270, 260)
            h.F.mnuToLine.PerformClick()
            f = h.Figs(2)
            Assert.Equal(clsFigure.EFKIND.FLINE, f.FKind)
            Assert.True(f.Closed)
            ' A rectangle becomes a closed line of its four corners, in order from O along U and
            ' then V.
            Assert.Equal({New PointF(250, 250), New PointF(300, 250), New PointF(300, 280), New PointF(250, 280)}, Pts(f))
            h.DrawBox(h.F.radModeEllipse, 250, 300, 350, 350)
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cheClose.Checked = True
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.Click(300, 325)
            h.F.mnuFig.PerformClick()
            h.F.mnuToLine.PerformClick()
            ' The closed ellipse is a pie, so conversion gives the arc line and then a separate
            ' line of one radius through the centre (300, 325).
            f = h.Figs(3) ' a full pie: the whole arc, ending where it starts, and one radius
            Assert.Equal(f.P(0), f.P(f.PNum - 1))
            Assert.Equal({f.P(0), New PointF(300, 325), f.P(0)}, Pts(h.Figs(4)))
        End Using
    End Sub

    <Fact>
    Public Sub ToLinesConvertsEverySelectedFigureAndAddsAPieLineOutsideTheLastGroup()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 100, 100, 150, 150)
            h.DrawBox(h.F.radModeEllipse, 200, 100, 300, 150)
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cheClose.Checked = True
                                            d.cboAngleEnd.Text = "270"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.Click(250, 125)
            h.F.mnuFig.PerformClick()
            h.DrawBox(h.F.radModeRectangle, 10, 10, 50, 50)
            h.DrawBox(h.F.radModeRectangle, 100, 10, 150, 50)
            h.Click(30, 30)
            h.Key(Keys.ControlKey, True) : h.Click(120, 30) : h.Key(Keys.ControlKey, False)
            h.F.mnuGroupN.PerformClick()
            h.F.mnuAll.PerformClick()
            h.F.mnuToLine.PerformClick()
            ' Every selected figure is converted, including the grouped rectangles.
            Assert.All(h.Figs, Sub(f) Assert.Equal(clsFigure.EFKIND.FLINE, f.FKind))
            Assert.Equal(5, h.Figs.Length)
            Assert.Equal(49, h.Figs(1).PNum) ' 0 to 270 degrees in 5.625 steps, the end point once
            Assert.Equal("[2,2]", h.Parts())
        End Using
    End Sub

    <Fact>
    Public Sub ReshapedLineIsHitAndStopsAtEdgeByItsPoints()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 100, 100, 200, 150)
            h.Click(150, 125)
            h.F.mnuToLine.PerformClick()
            DragHandle(h, 1, 200, 100, 350, 100)
            DragHandle(h, 2, 200, 150, 350, 150)
            ' The reshaped line now reaches x 350, so this far click is used to clear the
            ' selection.
            h.Click(380, 300) ' clears the selection
            ' (300, 125) was outside the original rectangle but is inside the stretched closed
            ' line.
            h.Click(300, 125)
            Assert.Equal(1, h.SelNum)
            ' A 90-unit drag would push the right points to 440; the move stops when they reach
            ' 400, so every point shifts by 50.
            h.Drag(300, 125, 390, 125)
            Assert.Equal({New PointF(150, 100), New PointF(400, 100), New PointF(400, 150), New PointF(150, 150)}, Pts(h.Figs(0)))
        End Using
    End Sub

    <Fact>
    Public Sub HandlesFollowFirstSelectedAfterOrder()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 10, 10, 50, 50)
            h.DrawBox(h.F.radModeRectangle, 100, 10, 150, 50)
            h.Click(30, 30)
            h.Key(Keys.ControlKey, True)
            h.Click(120, 30)
            h.Key(Keys.ControlKey, False)
            h.F.mnuOrderFront.PerformClick()
            Dim f As clsFigure = h.Figs(Sel(h)(0))
            ' After reordering, the first Sel entry may be at a new index; handle 4 must sit at
            ' that figure's bottom-right corner.
            Assert.Equal(h.HandleAt(f.O.X + f.U.X, f.O.Y + f.V.Y), CType(h.GetF("lblPlace"), Label())(4).Location)
        End Using
    End Sub

    <Fact>
    Public Sub PointDialogShowsAndMovesFunctionCentre()
        Using h As New Harness()
            h.F.radModeFunc.Checked = True
            h.Click(100, 100)
            Harness.OnDialog(Of frmFig)(Sub(d) d.btnOK.PerformClick())
            h.Click(200, 200)
            h.F.radModeArea.Checked = True
            h.Click(150, 120)
            ' Handle 8 sits at the function centre, (150, 150) for the box from (100, 100) to
            ' (200, 200).
            DragHandle(h, 8, 150, 150, 150, 150)
            Dim shown As String = ""
            Harness.OnDialog(Of frmPoint)(Sub(d)
                                              shown = d.cboPosX.Text & "," & d.cboPosY.Text
                                              d.cboPosX.Text = "170"
                                              d.btnOK.PerformClick()
                                          End Sub)
            h.F.mnuPnt.PerformClick()
            Assert.Equal("150,150", shown)
            Assert.Equal(New PointF(170, 150), h.Figs(0).FuncCenter)
        End Using
    End Sub

    <Fact>
    Public Sub SliceClosedLineAndConnectAtStartPoints()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 100, 100, 200, 150)
            h.Click(150, 125)
            h.F.mnuToLine.PerformClick()
            DragHandle(h, 0, 100, 100, 100, 100)
            ' Slicing a closed line at point 0 opens it and repeats the start point at the end, so
            ' the four corners become five points.
            h.F.mnuSlicePnt.PerformClick()
            Dim f As clsFigure = Assert.Single(h.Figs)
            Assert.False(f.Closed)
            Assert.Equal({New PointF(100, 100), New PointF(200, 100), New PointF(200, 150), New PointF(100, 150), New PointF(100, 100)}, Pts(f))
            h.F.mnuDelete.PerformClick()
            DrawLine(h, 100, 100, 200, 100)
            DrawLine(h, 100, 100, 100, 200)
            h.F.mnuAll.PerformClick()
            DragHandle(h, 0, 100, 100, 100, 100)
            ' Both lines start at (100, 100). The connected line runs from one far end through
            ' that shared point to the other far end, with the shared point kept once.
            h.F.mnuConnectPnt.PerformClick()
            f = Assert.Single(h.Figs)
            Assert.Equal({New PointF(100, 200), New PointF(100, 100), New PointF(200, 100)}, Pts(f))
        End Using
    End Sub

End Class
