' Splits Revit filled regions into grids of smaller filled regions, and holds the shared 2D
' cutting routines behind that. The form checks two size boxes. ChangeModel lets the user pick
' regions, and LaneCutting turns each region's largest face into GraphicsBlock loops: the largest
' loop is the boundary and the others are holes, all passed to CutArea. CutArea builds a line
' pattern with ContinuityCut, DislocationCut or a herringbone builder, lets ComTableServer
' assemble the pieces, then trims them against the boundary and the holes. CutFloorTile adds
' rotation to a chosen direction and gap shrinking through ShrinkProfile, and returns each piece
' with the holes it encloses.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib.ControlHelper.AppearanceSetting
Imports CadLib
Imports FuncIxreVik
Imports RebarChange
Imports AnalogButton.AnalogButton
Imports BaseControlLib.Progress
Imports RevitLibIxreVik
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.LayerObjectClass

Public Class LaneCut
    Implements IModelChangeUpdata, BaseFormInterFace
    ''' <summary>
    ''' ChangeModel calls Selection.PickObjects on this document, and nothing in this class assigns
    ''' it, so it must be set before ChangeModel runs.
    ''' </summary>
    Public uidoc As UIDocument = Nothing
    '在Keybd_event函数声明部分，我们使用了DllImport属性，它表明keybd_event函数包含在user32.dll文件中。同时还加入了CharSet程序集，它指示函数从DLL中取字符串参数时所用的字符集。
    <DllImport("user32.dll", EntryPoint:="keybd_event", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Shared Sub keybd_event(ByVal bVk As Keys, ByVal bScan As Byte, ByVal dwFlags As UInteger, ByVal dwExtraInfo As UInteger)
    End Sub

    ''' <summary>
    ''' Row object for the confirmation grid, one per distinct filled-region type name; IsSelection
    ''' starts False unless the constructor is told otherwise.
    ''' </summary>
    Public Class ParkingArea
        Private Name As String
        Public Property IsSelection As Boolean = False
        Public Property AreaName As String
            Get
                Return Name
            End Get
            Set(value As String)
                Name = value
            End Set
        End Property

        Sub New(pName As String, Optional IsSele As Boolean = False)
            IsSelection = IsSele
            AreaName = pName
        End Sub
    End Class


    ''' <summary>
    ''' This member and the next three have empty bodies, so ChangZD returns Boolean's default
    ''' False.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad

    End Sub


    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD

    End Function

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange

    End Sub

    ''' <summary>
    ''' Makes this form the target object of m_RevitHandler and raises event 1; the picking and
    ''' cutting are done in ChangeModel.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
    End Sub


    ''' <summary>
    ''' Keeps the length box to a whole number from 1000 to 99999. Text with a decimal point, an
    ''' out-of-range value or text CInt cannot convert resets the box to 1000 after a message.
    ''' Example: "500" fails the range check and becomes 1000, and "1500.0" is rejected by the point
    ''' check before any conversion.
    ''' </summary>
    Private Sub ComboBoxEdit1_LostFocus(sender As Object, e As EventArgs) Handles ComboBoxEdit1.LostFocus
        Try
            If ComboBoxEdit1.Text.Contains(".") Then
                MsgBox("请输入大于等于1000且小于等于99999的整数。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                ComboBoxEdit1.Text = 1000
                Return
            End If
            ' Non-numeric or overflowing text throws here and is handled by the Catch below.
            Dim value As Integer = CInt(ComboBoxEdit1.Text)
            If value > 99999 OrElse value < 1000 Then
                MsgBox("请输入大于等于1000且小于等于99999的整数。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                ComboBoxEdit1.Text = 1000
                Return
            End If
        Catch ex As Exception
            MsgBox("请输入大于等于1000且小于等于99999的整数。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            ComboBoxEdit1.Text = 1000
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Same rule as the length box, applied to the width box that ChangeModel reads as cutWidth.
    ''' </summary>
    Private Sub ComboBoxEdit2_LostFocus(sender As Object, e As EventArgs) Handles ComboBoxEdit2.LostFocus
        Try
            If ComboBoxEdit2.Text.Contains(".") Then
                MsgBox("请输入大于等于1000且小于等于99999的整数。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                ComboBoxEdit2.Text = 1000
                Return
            End If
            Dim value As Integer = CInt(ComboBoxEdit2.Text)
            If value > 99999 OrElse value < 1000 Then
                MsgBox("请输入大于等于1000且小于等于99999的整数。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                ComboBoxEdit2.Text = 1000
                Return
            End If
        Catch ex As Exception
            MsgBox("请输入大于等于1000且小于等于99999的整数。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            ComboBoxEdit2.Text = 1000
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Lists every filled-region type used in the active view in the LaneCutConfirmation grid. It
    ''' then hides this form and brings the Revit window to the front while the confirmation form is
    ''' shown.
    ''' </summary>
    Private Sub BtnDrawParking_Click(sender As Object, e As EventArgs) Handles BtnDrawParking.Click
        Dim frm As New LaneCutConfirmation
        Call SetGridViewAppearance(frm.GridView1)

        Dim FilterEleList As Autodesk.Revit.DB.FilteredElementCollector
        ' Limited to the active view. The True argument inverts the type filter, so element
        ' instances are returned and element types are not.
        FilterEleList = New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id)
        FilterEleList.WherePasses(New Autodesk.Revit.DB.ElementIsElementTypeFilter(True))
        Dim EleList As IList(Of Element)
        EleList = FilterEleList.ToElements()
        Dim FilledList As New List(Of FilledRegion)
        For Each Ele In EleList
            If TypeOf Ele Is FilledRegion Then
                Dim Filled As FilledRegion
                Filled = CType(Ele, FilledRegion)
                ' NameList removes duplicates, so several regions of one type produce a single
                ' grid row.
                Dim name = m_doc.GetElement(Filled.GetTypeId).Name
                If Not frm.NameList.Contains(name) Then
                    frm.NameList.Add(name)
                End If
            Else
                Continue For
            End If
        Next
        For Each item In frm.NameList
            ' Each distinct name becomes an unselected ParkingArea row in the grid's data list.
            frm.DataList.Add(New ParkingArea(item))
        Next
        frm.GridControl1.DataSource = frm.DataList
        frm.form = Me
        ' This form is hidden but stays open, and it is passed both as the owner and as the
        ' confirmation form's form field.
        Visible = False
        frm.Show(Control.FromHandle(Handle))
        ' With Revit in front, two Escape press/release pairs go to its window.
        SetForegroundWindow(Autodesk.Windows.ComponentManager.ApplicationWindow)
        keybd_event(Keys.Escape, 0, 0, 0)
        keybd_event(Keys.Escape, 0, 2, 0)
        keybd_event(Keys.Escape, 0, 0, 0)
        keybd_event(Keys.Escape, 0, 2, 0)
    End Sub

    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "区域"
        End Get
    End Property

    ''' <summary>
    ''' Lets the user pick elements and keeps only FilledRegions. It reads the length and width
    ''' boxes and cuts every kept region under a marquee progress. It returns silently when the pick
    ''' is cancelled or contains no filled region.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        Dim filledRegions As New List(Of Reference)
        Try
            ' A cancelled pick throws. The exception is swallowed, and the empty list makes the
            ' method return below.
            filledRegions = uidoc.Selection.PickObjects(ObjectType.Element, "请选择需要分割的填充区域")

        Catch ex As Exception
        End Try
        If filledRegions.Count = 0 Then
            Return
        End If
        Dim filledlist As New List(Of Element)
        For Each objectr As Reference In filledRegions
            Dim ele As Element = m_doc.GetElement(objectr.ElementId)
            If TypeOf ele Is FilledRegion Then
                filledlist.Add(ele)
            Else
                Continue For
            End If
        Next
        If filledlist.Count = 0 Then
            Return
        End If
        '分割长度和宽度
        Dim cutLong, cutWidth As Integer
        ' The progress is closed in Finally even when a conversion or the cutting throws.
        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在分割区域")
        Try
            ' The length box sets the Y step and the width box sets the X step of the grid.
            cutLong = CInt(ComboBoxEdit1.Text)
            cutWidth = CInt(ComboBoxEdit2.Text)
            LaneCutting(filledlist, cutLong, cutWidth)
        Finally
            MarqueeProgress.close()
        End Try
        ' LaneCutting raises IsMessage when a region's outer bounding box fits inside one cell.
        ' The message is shown once for the whole batch, and the flag is reset for the next run.
        If IsMessage Then
            MsgBox("存在长宽小于输入数值的区域。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            IsMessage = False
        End If

    End Sub
    ''' <summary>
    ''' Shared by all LaneCut instances. LaneCutting sets it and ChangeModel clears it.
    ''' </summary>
    Public Shared IsMessage As Boolean = False
    ''' <summary>
    ''' Closing the form raises EnumButtonType.cut on m_Handler.
    ''' </summary>
    Private Sub LaneCut_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        m_Handler.EventRaise(EnumButtonType.cut)
    End Sub

    ''' <summary>
    ''' Registers this form and its FilledCut form type with m_Handler when the form loads.
    ''' </summary>
    Private Sub LaneCut_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_Handler.m_FormType = FormType.FilledCut
        m_Handler.m_Form = Me
        BtnDrawParking.Focus()
    End Sub
    ''' <summary>
    ''' Cuts each region on its own. It finds the region's largest planar face, turns the face's
    ''' edge loops into GraphicsBlocks and cuts with the continuous pattern. The pieces are created
    ''' as new filled regions of the same type in the active view. The original is deleted only when
    ''' every piece was created, so a region whose pieces fail stays as it was.
    ''' </summary>
    Public Sub LaneCutting(filledlist As List(Of Element), lon As Integer, wid As Integer)
        ' One Transaction object is reused. For each region it is started for creation and, on
        ' success, started again for deletion; each run ends with Commit or RollBack before the
        ' next Start.
        Dim myTrans As Transaction = New Transaction(m_doc)
        For Each fdle As Element In filledlist
            Dim curveloops As New List(Of CurveLoop)
            '获取该元素的平面
            Dim planarfacelist As List(Of Autodesk.Revit.DB.PlanarFace) = PublicMethod.GetAllFaceList(m_doc, fdle)
            ' An element with no planar face is skipped and left unchanged.
            If planarfacelist.Count = 0 Then
                Continue For
            End If
            ' Only the face with the largest area is used. Its loops hold the outer boundary and
            ' any inner openings.
            Dim planarface As Autodesk.Revit.DB.PlanarFace = planarfacelist.OrderByDescending(Function(x) x.Area).FirstOrDefault
            curveloops.AddRange(planarface.GetEdgesAsCurveLoops())
            Dim cadGrlist As New List(Of GraphicsBlock)
            Dim maxIndex As Integer = -1
            For Each cur In curveloops
                Dim pCurArray() As GraphicsBlock = Nothing
                For Each crv As Autodesk.Revit.DB.Curve In cur
                    Dim ptr As GraphicsBlock = RevitTransCadGraphy.GetLineOrArc_Curev(crv)
                    ' The array grows by one slot per curve, so the curves keep their loop order
                    ' when ConstructGraphy joins them.
                    If pCurArray Is Nothing Then ReDim pCurArray(0) Else ReDim Preserve pCurArray(pCurArray.Length)
                    pCurArray(pCurArray.Length - 1) = ptr
                Next
                Dim cadGraoy As GraphicsBlock = LayerObjectClass.ConstructGraphy(pCurArray)
                cadGrlist.Add(cadGraoy)
            Next


            ' Starting from Double.MinValue ensures the first loop is taken, so maxIndex is a
            ' valid index once the face has given at least one loop.
            Dim maxArea As Double = Double.MinValue
            For index As Integer = 0 To cadGrlist.Count - 1
                Dim Gra As GraphicsBlock = cadGrlist(index)
                If Gra.CalcArea > maxArea Then
                    maxIndex = index
                    maxArea = Gra.CalcArea
                End If
            Next
            '遍历层次的区域，以及已经存在的框架

            Dim Max As GraphicsBlock = cadGrlist(maxIndex)
            ' The X extent is compared with the width and the Y extent with the length. Example: a
            ' 900 by 1800 boundary with width 1000 and length 2000 fits in one cell and sets
            ' IsMessage, but it is still cut.
            If Max.DblMbr.XMax - Max.DblMbr.XMin <= wid AndAlso Max.DblMbr.YMax - Max.DblMbr.YMin <= lon Then
                IsMessage = True
            End If
            ' Once the outer loop is removed, the loops left in cadGrlist are the holes passed to
            ' CutArea.
            cadGrlist.RemoveAt(maxIndex)
            ' The grid is anchored at the lower-left corner of the boundary's bounding box. The
            ' default "连续" pattern is used with no gap.
            Dim lst As List(Of GraphicsBlock) = CutArea(Max, cadGrlist, New PointDouble(Max.DblMbr.XMin, Max.DblMbr.YMin), lon, wid)

            Dim allCreated As Boolean = True
            Dim clst As New List(Of CurveLoop)
            For Each Gra In lst
                Try
                    ' A piece that converts to Nothing is dropped silently. Only a conversion that
                    ' throws marks the region as not fully created.
                    Dim cvl As CurveLoop = PublicMethod.TurnCurveloop(Gra, 0)

                    If cvl Is Nothing Then
                        Continue For
                    End If
                    clst.Add(cvl)
                Catch ex As Exception
                    allCreated = False
                End Try
            Next
            ' With no pieces there is nothing to replace the original with.
            If clst.Count = 0 Then allCreated = False
            Try

                ' All pieces of one region are created in one transaction, so a single failure
                ' rolls them all back.
                myTrans.Start("分割区域")
                For Each oneClst In clst
                    Try
                        ' Each piece gets the original region's type, a single boundary loop and
                        ' the active view.
                        Dim fill As FilledRegion = FilledRegion.Create(m_doc, fdle.GetTypeId, m_doc.ActiveView.Id, {oneClst}.ToList)
                    Catch ex As Exception
                        allCreated = False
                    End Try

                Next

                ' A commit that does not report Committed counts as a failure, so the original is
                ' kept.
                If allCreated Then
                    If myTrans.Commit() <> TransactionStatus.Committed Then allCreated = False
                Else
                    myTrans.RollBack()
                End If
            Catch ex As Exception
                allCreated = False
                myTrans.RollBack()
            End Try
            ' Deletion runs in its own transaction after the pieces are committed. If it fails,
            ' the new pieces stay beside the original.
            If allCreated Then
                Try
                    myTrans.Start("删除原始区域")
                    m_doc.Delete(fdle.Id)
                    myTrans.Commit()
                Catch ex As Exception
                    myTrans.RollBack()
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Produces the pieces for boundary Max with holes AreaList. A pattern builder first covers
    ''' Max's bounding box. Pieces outside Max or inside a hole are then dropped, and pieces
    ''' crossing Max's edges or a hole's edges are split by the GraphicsMathLib overlap routines.
    ''' Max and every hole must be UnionBlocks, because their data lists are read. Dislocation is
    ''' used only by "错位".
    ''' </summary>
    Public Shared Function CutArea(Max As GraphicsBlock, AreaList As List(Of GraphicsBlock), pt0 As PointDouble, lon As Double, wid As Double,
                                   Optional str As String = "连续", Optional crackX As Double = 0, Optional crackY As Double = 0,
                                   Optional Dislocation As Double = 1 / 4) As List(Of GraphicsBlock)
        Dim CutList As New List(Of GraphicsBlock)

         '0410框内有预埋件的情况    
        If str = "连续" Then
            ' For grid patterns the gap is added to the step. Example: length 1000 with crackY 5
            ' gives rows every 1005.
            CutList.AddRange(ContinuityCut(Max, pt0, lon + crackY, wid + crackX))

        ElseIf str = "错位" Then
            CutList.AddRange(DislocationCut(Max, pt0, lon + crackY, wid + crackX, Dislocation))

        ElseIf str = "人字" Then
            ' For "人字" the boundary and the holes are turned by -45 degrees about pt0, and the
            ' pattern is built axis-aligned in that frame. The holes are written back into the
            ' caller's list, so the caller sees them rotated afterwards.
            Max = RotateGrap(Max, -45, pt0)

            For areaIndex As Integer = 0 To AreaList.Count - 1
                AreaList(areaIndex) = RotateGrap(AreaList(areaIndex), -45, pt0)
            Next

            ' Equal sizes give a plain square grid in the rotated frame. Otherwise RightHand is
            ' used when length exceeds width and LeftHand when width exceeds length, and the gaps
            ' are passed separately instead of being added to the sizes.
            If lon = wid Then
                CutList.AddRange(ContinuityCut(Max, pt0, lon + crackY, wid + crackX))
            ElseIf lon > wid Then

                CutList.AddRange(HumanShapeCutRightHand(Max, pt0, lon, wid, crackX, crackY))
            Else

                CutList.AddRange(HumanShapeCutLeftHand(Max, pt0, lon, wid, crackX, crackY))
            End If
        Else
            ' Any other pattern name falls back to the continuous grid.
            CutList.AddRange(ContinuityCut(Max, pt0, lon + crackY, wid + crackX))
        End If

        ' RemoveAt and the index increment never happen together, so after a removal the same
        ' index is checked again and no piece is skipped.
        Dim Index As Integer = 0
        While Index < CutList.Count
            Dim Gra As GraphicsBlock = CutList(Index)
            If Not IsOverGraphy1(Max, Gra) Then
                CutList.RemoveAt(Index)
            Else
                Index += 1
            End If
        End While

        ' Pieces lying wholly inside a hole are dropped before the splitting below.
        If AreaList IsNot Nothing Then
            For Each Gra As GraphicsBlock In AreaList
                Index = 0
                While Index < CutList.Count
                    Dim tmpGra As GraphicsBlock = CutList(Index)
                    If IsFullContain(Gra, tmpGra) Then
                        CutList.RemoveAt(Index)
                    Else
                        Index += 1
                    End If
                End While
            Next
        End If
        '构件之间做相减
        Index = 0
        ' Each piece that overlaps any edge of the boundary is replaced by the result of
        ' GetOverGraphy against Max. The loop bound is read again on every pass, so pieces
        ' appended here are checked too. A Nothing result leaves the piece unchanged.
        While Index < CutList.Count '做相减
            Dim tmpGra As GraphicsBlock = CutList(Index)
            For Each tmpGra2 As GraphicsBlock In DirectCast(Max, UnionBlock).data
                If IsOverGraphy(tmpGra, tmpGra2) Then
                    Dim overGraphy() As UnionBlock = Nothing
                    GetOverGraphy(GraphicsMathLib.PubModule.CadObj, Max, tmpGra, overGraphy)
                    If overGraphy Is Nothing Then Exit For
                    For Index2 As Integer = 0 To overGraphy.Length - 1
                        ' The first result takes the piece's slot and the others are added at the
                        ' end of the list.
                        If Index2 = 0 Then CutList(Index) = overGraphy(0) Else CutList.Add(overGraphy(Index2))
                    Next
                    Exit For
                End If
            Next
            Index += 1
        End While

        If AreaList IsNot Nothing Then
            ' The hole pass runs three times over every hole, so pieces appended by one pass, or
            ' still crossing a hole edge, are split again by the next pass.
            For Index99 As Integer = 0 To 2
                For Each tmpGra As GraphicsBlock In AreaList
                    Index = 0
                    While Index < CutList.Count
                        Dim tmpGra2 As GraphicsBlock = CutList(Index)
                        For Each tmpGra3 As GraphicsBlock In DirectCast(tmpGra, UnionBlock).data
                            If IsOverGraphy(tmpGra2, tmpGra3) Then
                                Dim overGraphy() As UnionBlock = Nothing
                                ' For a piece crossing a hole edge, the calls run in a chain:
                                ' GetOverGraphy against the hole, GetNotOverGraphy1 of the piece
                                ' against the first overlap, then two GetRidOfObj2 calls. Each
                                ' call feeds the next, and any Nothing result leaves the piece
                                ' unchanged.
                                GetOverGraphy(GraphicsMathLib.PubModule.CadObj, tmpGra, tmpGra2, overGraphy)
                                If overGraphy Is Nothing Then Exit For

                                Dim noOverGraphy() As UnionBlock = Nothing
                                GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, tmpGra2, overGraphy(0), noOverGraphy)
                                If noOverGraphy Is Nothing Then Exit For

                                Dim rodl() As UnionBlock = Nothing
                                GetRidOfObj2(noOverGraphy, tmpGra2, rodl)

                                If rodl Is Nothing Then Exit For
                                Dim newOver() As UnionBlock
                                newOver = Nothing
                                GetRidOfObj2(rodl, overGraphy(0), newOver)

                                If newOver Is Nothing Then Exit For
                                For Index2 As Integer = 0 To newOver.Length - 1
                                    ' As in the boundary pass, the first result replaces the piece
                                    ' and the rest are appended.
                                    If Index2 = 0 Then CutList(Index) = newOver(0) Else CutList.Add(newOver(Index2))
                                Next
                                Exit For
                            End If
                        Next
                        Index += 1
                    End While
                Next
            Next
        End If

        ' Splitting can leave pieces that now lie wholly inside a hole, so the containment filter
        ' runs once more.
        If AreaList IsNot Nothing Then
            For Each Gra As GraphicsBlock In AreaList
                Index = 0
                While Index < CutList.Count
                    Dim tmpGra As GraphicsBlock = CutList(Index)
                    If IsFullContain(Gra, tmpGra) Then
                        CutList.RemoveAt(Index)
                    Else
                        Index += 1
                    End If
                End While
            Next
        End If


        Return CutList
    End Function

    ''' <summary>
    ''' 连续分割，之间相联的
    ''' </summary>
    ''' <param name="Max"></param>
    ''' <param name="pt0"></param>
    ''' <param name="lon"></param>
    ''' <param name="wid"></param>
    ''' <returns></returns>
    Public Shared Function ContinuityCut(Max As GraphicsBlock, pt0 As PointDouble, lon As Double, wid As Double) As List(Of GraphicsBlock)

        ' Builds a full rectangular grid over Max's bounding box, with vertical lines every wid
        ' and horizontal lines every lon, aligned to pt0. ComTableServer then assembles the cells.
        ' The lines run past the box by at least one step on every side, so edge cells are
        ' complete before CutArea trims them. wid and lon must be positive, or the alignment loops
        ' never end.
        Dim llst As New List(Of PolyLineBlock)
        Dim tempx As Double = pt0.X
        Dim tempy As Double = pt0.Y
        ' Puts the first vertical line on pt0's grid at or left of XMin, then one step further
        ' left if pt0.X was not already XMin. Example with wid 1000 and XMin 0: pt0.X 2500 steps
        ' down to -500 and then -1500; pt0.X -2500 steps up to 500 and then back to -500; pt0.X 0
        ' stays at 0.
        If tempx > Max.DblMbr.XMin Then
            While tempx > Max.DblMbr.XMin
                tempx = tempx - wid
            End While
            tempx = tempx - wid
        ElseIf tempx < Max.DblMbr.XMin Then
            While tempx < Max.DblMbr.XMin
                tempx = tempx + wid
            End While
            tempx = tempx - wid
        End If

        ' Same alignment for the first horizontal line, stepping by lon from YMin.
        If tempy > Max.DblMbr.YMin Then
            While tempy > Max.DblMbr.YMin
                tempy = tempy - lon
            End While
            tempy = tempy - lon
        ElseIf tempy < Max.DblMbr.YMin Then
            While tempy < Max.DblMbr.YMin
                tempy = tempy + lon
            End While
            tempy = tempy - lon
        End If

        Dim idx As Integer = 0
        ' Vertical lines run from two steps below YMin to one step above YMax, and stop once they
        ' pass XMax + wid. Example: tempx 0, XMax 2500 and wid 1000 give lines at 0, 1000, 2000
        ' and 3000.
        While tempx + wid * idx < Max.DblMbr.XMax + wid
            '在x方向添加一条线
            Dim Gra As GraphicsBlock = LayerObjectClass.ConstructGraphy(New PointDouble(tempx + wid * idx, Max.DblMbr.YMin - lon * 2), New PointDouble(tempx + wid * idx, Max.DblMbr.YMax + lon))
            llst.Add(DirectCast(Gra, PolyLineBlock))
            idx += 1
        End While

        idx = 0
        While tempy + lon * idx < Max.DblMbr.YMax + lon
            ' Horizontal lines start two steps left of XMin and end one step past XMax.
            Dim Gra As GraphicsBlock = LayerObjectClass.ConstructGraphy(New PointDouble(Max.DblMbr.XMin - wid * 2, tempy + lon * idx), New PointDouble(Max.DblMbr.XMax + wid, tempy + lon * idx))
            llst.Add(DirectCast(Gra, PolyLineBlock))
            idx += 1
        End While


        ' The lines go to ComTableServer with no text objects, and the pieces are whatever
        ' GetmUnionCol returns.
        Dim Cutter As New RebarChange.ComTableServer(GraphicsMathLib.PubModule.CadObj, llst, New List(Of TextObjectBlock))
        Dim lst As New List(Of GraphicsBlock)
        lst.AddRange(Cutter.GetmUnionCol())
        Return lst

    End Function

    ''' <summary>
    ''' 错动分割
    ''' </summary>
    ''' <param name="Max"></param>
    ''' <param name="pt0"></param>
    ''' <param name="lon"></param>
    ''' <param name="wid"></param>
    ''' <param name="Dislocation">错位偏移数量，默认是0.25</param>
    ''' <returns></returns>
    Public Shared Function DislocationCut(Max As GraphicsBlock, pt0 As PointDouble, lon As Double, wid As Double, Optional ByVal Dislocation As Double = 1 / 4) As List(Of GraphicsBlock)
        ' Builds a running-bond pattern. Full horizontal lines are placed every lon, then short
        ' vertical joints are added in each row. Even rows have joints at whole multiples of wid,
        ' and odd rows are shifted by Dislocation of a step. tempx and tempy are aligned as in
        ' ContinuityCut.
        Dim llst As New List(Of PolyLineBlock)
        Dim tempx As Double = pt0.X
        Dim tempy As Double = pt0.Y
        If tempx > Max.DblMbr.XMin Then
            While tempx > Max.DblMbr.XMin
                tempx = tempx - wid
            End While
            tempx = tempx - wid
        ElseIf tempx < Max.DblMbr.XMin Then
            While tempx < Max.DblMbr.XMin
                tempx = tempx + wid
            End While
            tempx = tempx - wid
        End If

        If tempy > Max.DblMbr.YMin Then
            While tempy > Max.DblMbr.YMin
                tempy = tempy - lon
            End While
            tempy = tempy - lon
        ElseIf tempy < Max.DblMbr.YMin Then
            While tempy < Max.DblMbr.YMin
                tempy = tempy + lon
            End While
            tempy = tempy - lon
        End If

        Dim secList As New List(Of PolyLineBlock)
        Dim idx As Integer = 0
        ' Rows are stored first, so a row's position in llst gives the even/odd parity used for
        ' its joints.
        While tempy + lon * idx < Max.DblMbr.YMax + lon
            Dim Gra As GraphicsBlock = LayerObjectClass.ConstructGraphy(New PointDouble(tempx - wid * 2, tempy + lon * idx), New PointDouble(Max.DblMbr.XMax + wid, tempy + lon * idx))
            llst.Add(DirectCast(Gra, PolyLineBlock))
            idx += 1
        End While
        '_______________________________________构造所有的线，都是全的______________________________
        secList.Add(LayerObjectClass.ConstructGraphy(New PointDouble(tempx, Max.DblMbr.YMin - lon * 2), New PointDouble(tempx, Max.DblMbr.YMax + lon)))
        secList.Add(LayerObjectClass.ConstructGraphy(New PointDouble(Max.DblMbr.XMax + wid, Max.DblMbr.YMin - lon * 2), New PointDouble(Max.DblMbr.XMax + wid, Max.DblMbr.YMax + lon)))

        idx = 0
        Dim p1, p2 As PointDouble
        ' For each column, every row gets one joint one row tall, starting at the row's own Y.
        ' Example with tempx 0, wid 1000 and Dislocation 0.25: even rows get joints at 1000, 2000
        ' and so on, and odd rows at 250, 1250 and so on. The loop stops once the odd-row joint
        ' passes XMax + wid.
        While tempx + wid * (idx + Dislocation) < Max.DblMbr.XMax + wid
            For index As Integer = 0 To llst.Count - 1
                Dim pline As PolyLineBlock = llst.Item(index)
                ' Only p1's Y is used, and both ends of a row line share it.
                pline.GetBegEndPoint(p1, p2)
                If index Mod 2 = 0 Then

                    Dim tem As GraphicsBlock = Nothing
                    tem = LayerObjectClass.ConstructGraphy(New PointDouble(tempx + wid * (idx + 1), p1.Y), New PointDouble(tempx + wid * (idx + 1), p1.Y + lon))
                    secList.Add(tem)
                Else
                    Dim tem As GraphicsBlock = LayerObjectClass.ConstructGraphy(New PointDouble(tempx + wid * (idx + Dislocation), p1.Y), New PointDouble(tempx + wid * (idx + Dislocation), p1.Y + lon))
                    secList.Add(tem)

                End If

            Next
            idx += 1
        End While
        '______________________________________________________上一步已经全部做完，还剩下处理部分___
        llst.AddRange(secList)

        Dim Cutter As New RebarChange.ComTableServer(GraphicsMathLib.PubModule.CadObj, llst, New List(Of TextObjectBlock))
        Dim lst As New List(Of GraphicsBlock)
        lst.AddRange(Cutter.GetmUnionCol())
        Return lst
    End Function

    ''' <summary>
    ''' 人字形分割，这是要求行数等于列数,人字分割要求
    ''' </summary>
    ''' <param name="Max"></param>
    ''' <param name="pt0"></param>
    ''' <param name="lon"></param>
    ''' <param name="wid"></param>
    ''' <returns></returns>
    Public Shared Function HumanShapeCutLeftHand(Max As GraphicsBlock, pt0 As PointDouble, lon As Double, wid As Double, Optional crackX As Double = 0, Optional crackY As Double = 0) As List(Of GraphicsBlock)
        '改为先旋转后切割
        Dim llst As New List(Of PolyLineBlock)
        ' Herringbone for width greater than length. Each AddLineListLeftHand motif is a standing
        ' tile beside a lying tile. Motifs are laid along diagonals that step by (lon + crackX,
        ' lon + crackY), and successive diagonals start bigWid apart in X and smallWid apart in Y.
        ' The first loop fills the diagonals starting left of tempx and the second those starting
        ' right of it. wid must exceed lon so that smallWid is positive.
        Dim tempx As Double = pt0.X
        Dim tempy As Double = pt0.Y
        'p1_7        p1_6        p1_5        p1_4        p1_3        p1_2        p1_0
        '        p1_11       p1_10       p1_9       p1_8       p1_1
        '                            p1pt
        '        p2_11       p2_10       p2_9       p2_8       p2_1
        'p2_7        p2_6        p2_5        p2_4        p2_3        p2_2        p2_0
        Dim bigWid As Double = wid + lon + crackX * 2
        ' Example with wid 600, lon 200 and no gaps: bigWid is 800, the lying and standing tiles
        ' side by side, and smallWid is 400.
        Dim smallWid As Double = wid - lon
        ' X is aligned in bigWid steps and then pulled back by one length plus gap. Y is aligned
        ' in smallWid steps and pulled back the same way.
        If tempx > Max.DblMbr.XMin Then
            While tempx > Max.DblMbr.XMin
                tempx = tempx - bigWid
            End While
            tempx = tempx - lon - crackX
        ElseIf tempx < Max.DblMbr.XMin Then
            While tempx < Max.DblMbr.XMin
                tempx = tempx + bigWid
            End While
            tempx = tempx - lon - crackX
        End If

        If tempy > Max.DblMbr.YMin Then
            While tempy > Max.DblMbr.YMin
                tempy = tempy - smallWid
            End While
            tempy = tempy - lon - crackY
        ElseIf tempy < Max.DblMbr.YMin Then
            While tempy < Max.DblMbr.YMin
                tempy = tempy + smallWid
            End While
            tempy = tempy - lon - crackY
        End If

        Dim idx As Integer = 0
        Dim subIdx As Integer = 0

        Dim startX As Double, startY As Double
        While tempy + smallWid * idx < Max.DblMbr.YMax + smallWid
            '在x方向添加一条线********************************************************************************
            startY = tempy + smallWid * idx
            subIdx = 0
            startX = tempx - bigWid * idx
            ' Slides the start up its diagonal until it is no more than one bigWid left of tempx,
            ' so far-left diagonals do not start well outside the box.
            While startX < tempx - bigWid
                startY = startY + lon + crackY
                startX = startX + lon + crackX
            End While

            ' Because of OrElse, a diagonal keeps adding motifs while either coordinate is still
            ' inside the box plus one step. This overruns on the other axis, and CutArea then
            ' removes the pieces outside Max.
            While startX + (lon + crackX) * subIdx < Max.DblMbr.XMax + lon + crackX OrElse startY + (lon + crackY) * subIdx < Max.DblMbr.YMax + lon + crackY
                AddLineListLeftHand(llst, startX + (lon + crackX) * subIdx, startY + (lon + crackY) * subIdx, wid, lon, crackX, crackY)
                subIdx += 1
            End While
            idx += 1
        End While
        idx = 1
        '***************************************************************************************************************************88****************************************************
        While tempx + bigWid * idx < Max.DblMbr.XMax + bigWid
            '在x方向添加一条线
            '在x方向添加一条线
            startY = tempy - smallWid * idx
            subIdx = 0
            startX = tempx + bigWid * idx
            ' For diagonals to the right, the start slides up until its Y reaches tempy -
            ' smallWid.
            While startY < tempy - smallWid
                startY = startY + lon + crackY
                startX = startX + lon + crackX
            End While
            While startX + (lon + crackX) * subIdx < Max.DblMbr.XMax + lon + crackX OrElse startY + (lon + crackY) * subIdx < Max.DblMbr.YMax + lon + crackY
                AddLineListLeftHand(llst, startX + (lon + crackX) * subIdx, startY + (lon + crackY) * subIdx, wid, lon, crackX, crackY)
                subIdx += 1
            End While
            idx += 1
        End While

        Dim Cutter As New RebarChange.ComTableServer(GraphicsMathLib.PubModule.CadObj, llst, New List(Of TextObjectBlock))
        Dim lst As New List(Of GraphicsBlock)
        lst.AddRange(Cutter.GetmUnionCol())
        Return lst

    End Function
    ''' <summary>
    ''' Adds six segments for two tiles on a common base starting at (tempx, tempy). On the left is
    ''' a standing tile lon + crackX wide and wid + cracky tall; on its right is a lying tile wid +
    ''' crackX wide and lon + cracky tall. Example with lon 200, wid 600, no gaps, at (0, 0):
    ''' standing tile 0..200 by 0..600, lying tile 200..800 by 0..200; the shared side is drawn full
    ''' height from p1_2 to p1_3.
    ''' </summary>
    Public Shared Sub AddLineListLeftHand(ByRef lineList As List(Of PolyLineBlock), tempx As Double, tempy As Double, wid As Double, lon As Double, crackX As Double, cracky As Double)
        Dim p1_0, p1_1, p1_2, p1_3 As PointDouble
        Dim p1_7, p1_8, p1_9 As PointDouble
        'p1_7        p1_6        p1_5        p1_4        p1_3        p1_2        p1_0
        '        p1_11       p1_10       p1_9       p1_8       p1_1
        '                            p1pt
        '        p2_11       p2_10       p2_9       p2_8       p2_1
        'p2_7        p2_6        p2_5        p2_4        p2_3        p2_2        p2_0
        p1_0 = New PointDouble(tempx, tempy)
        p1_1 = New PointDouble(tempx, tempy + wid + cracky)
        p1_2 = New PointDouble(tempx + lon + crackX, tempy + wid + cracky)
        p1_3 = New PointDouble(tempx + lon + crackX, tempy)

        p1_8 = New PointDouble(tempx + lon + crackX, tempy + lon + cracky)
        p1_9 = New PointDouble(tempx + lon + wid + crackX * 2, tempy + lon + cracky)
        p1_7 = New PointDouble(tempx + lon + wid + crackX * 2, tempy)
        '----------------------------------
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_0, p1_1), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_1, p1_2), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_2, p1_3), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_0, p1_7), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_8, p1_9), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_9, p1_7), PolyLineBlock))
    End Sub

    ''' <summary>
    ''' Mirror of the left-hand builder, for length greater than width. Alignment is taken from
    ''' XMax, diagonals step up and to the left by (wid + crackX, wid + crackY), and smallWid is lon
    ''' - wid, so lon must exceed wid. The first loop covers diagonals starting right of tempx and
    ''' the second those starting left of it.
    ''' </summary>
    Public Shared Function HumanShapeCutRightHand(Max As GraphicsBlock, pt0 As PointDouble, lon As Double, wid As Double, Optional crackX As Double = 0, Optional crackY As Double = 0) As List(Of GraphicsBlock)
        Dim llst As New List(Of PolyLineBlock)
        Dim tempx As Double = pt0.X
        Dim tempy As Double = pt0.Y

        Dim bigWid As Double = wid + lon + crackX * 2
        Dim smallWid As Double = lon - wid
        ' X is aligned to XMax in bigWid steps and pushed right by one width plus gap. Y is
        ' aligned from YMin in smallWid steps and pulled down by one width plus gap.
        If tempx > Max.DblMbr.XMax Then

            While tempx > Max.DblMbr.XMax
                tempx = tempx - bigWid
            End While
            tempx = tempx + wid + crackX
        ElseIf tempx < Max.DblMbr.XMax Then

            While tempx < Max.DblMbr.XMax
                tempx = tempx + bigWid
            End While
            tempx = tempx + wid + crackX
        End If

        If tempy > Max.DblMbr.YMin Then
            While tempy > Max.DblMbr.YMin
                tempy = tempy - smallWid
            End While
            tempy = tempy - wid - crackY
        ElseIf tempy < Max.DblMbr.YMin Then
            While tempy < Max.DblMbr.YMin
                tempy = tempy + smallWid
            End While
            tempy = tempy - wid - crackY
        End If

        Dim idx As Integer = 0
        Dim subIdx As Integer = 0
        '现在开始

        Dim startX As Double, startY As Double
        While tempy + smallWid * idx < Max.DblMbr.YMax + smallWid
            '在x方向添加一条线********************************************************************************
            subIdx = 0

            startY = tempy + smallWid * idx
            startX = tempx + bigWid * idx
            While startX > tempx + bigWid
                startY = startY + wid + crackY
                startX = startX - wid - crackX
            End While
            ' Motifs go up and to the left until X is past XMin minus one step and Y is past YMax
            ' plus one step.
            While startX - (wid + crackX) * subIdx > Max.DblMbr.XMin - wid - crackX OrElse startY + (wid + crackY) * subIdx < Max.DblMbr.YMax + wid + crackY
                AddLineListRightHand(llst, startX - (wid + crackX) * subIdx, startY + (wid + crackY) * subIdx, wid, lon, crackX, crackY)
                subIdx += 1
            End While

            idx += 1
        End While

        idx = 1
        '**********************************************************************************************************************************************************************************************************************************************************************************************
        While tempx - bigWid * idx > Max.DblMbr.XMin - bigWid
            '在x方向添加一条线
            subIdx = 0
            startY = tempy - smallWid * idx
            startX = tempx - bigWid * idx
            While startY < tempy - smallWid
                startY = startY + wid + crackY
                startX = startX - wid - crackX
            End While

            While startX - (wid + crackX) * subIdx > Max.DblMbr.XMin - wid - crackX OrElse startY + (wid + crackY) * subIdx < Max.DblMbr.YMax + wid + crackY
                AddLineListRightHand(llst, startX - (wid + crackX) * subIdx, startY + (wid + crackY) * subIdx, wid, lon, crackX, crackY)
                subIdx += 1
            End While

            idx += 1
        End While

        Dim Cutter As New RebarChange.ComTableServer(GraphicsMathLib.PubModule.CadObj, llst, New List(Of TextObjectBlock))
        Dim lst As New List(Of GraphicsBlock)
        lst.AddRange(Cutter.GetmUnionCol())
        Return lst
    End Function

    ''' <summary>
    ''' Uses the same points as the left-hand motif, but for length greater than width. On the left
    ''' is a lying tile lon + crackX wide and wid + cracky tall; on the right is a standing tile wid
    ''' + crackX wide and lon + cracky tall. The shared side runs from p1_8 down to p1_3, the
    ''' standing tile's full height. Example with lon 600, wid 200, no gaps, at (0, 0): lying tile
    ''' 0..600 by 0..200, standing tile 600..800 by 0..600.
    ''' </summary>
    Public Shared Sub AddLineListRightHand(ByRef lineList As List(Of PolyLineBlock), tempx As Double, tempy As Double, wid As Double, lon As Double, crackX As Double, cracky As Double)
        Dim p1_0, p1_1, p1_2, p1_3 As PointDouble
        Dim p1_7, p1_8, p1_9 As PointDouble
        'p1_7        p1_6        p1_5        p1_4        p1_3        p1_2        p1_0
        '        p1_11       p1_10       p1_9       p1_8       p1_1
        '                            p1pt
        '        p2_11       p2_10       p2_9       p2_8       p2_1
        'p2_7        p2_6        p2_5        p2_4        p2_3        p2_2        p2_0
        p1_0 = New PointDouble(tempx, tempy)
        p1_1 = New PointDouble(tempx, tempy + wid + cracky)
        p1_2 = New PointDouble(tempx + lon + crackX, tempy + wid + cracky)
        p1_3 = New PointDouble(tempx + lon + crackX, tempy)

        p1_8 = New PointDouble(tempx + lon + crackX, tempy + lon + cracky)
        p1_9 = New PointDouble(tempx + lon + wid + crackX * 2, tempy + lon + cracky)
        p1_7 = New PointDouble(tempx + lon + wid + crackX * 2, tempy)

        '----------------------------------
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_0, p1_1), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_1, p1_2), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_8, p1_3), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_0, p1_7), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_8, p1_9), PolyLineBlock))
        lineList.Add(DirectCast(LayerObjectClass.ConstructGraphy(p1_9, p1_7), PolyLineBlock))
    End Sub

    ''' <summary>
    ''' Cuts Max into tiles laid along the angle ComponentMath.GetLineAngle gives for pt1 to pt0,
    ''' shrinks each tile by the gaps and pairs it with the holes it encloses. Max is shrunk by
    ''' ShrinkDic if that is positive, rotated by minus the angle about pt0 so the pattern is
    ''' axis-aligned, cut by CutArea, and every result is rotated back. The dictionary maps each
    ''' tile to its enclosed holes, grown by the gaps, or to Nothing.
    ''' </summary>
    Public Shared Function CutFloorTile(Max As GraphicsBlock, AreaList As List(Of GraphicsBlock), pt0 As PointDouble, pt1 As PointDouble, lon As Double, wid As Double, str As String, Optional crackX As Double = 0, Optional crackY As Double = 0, Optional ShrinkDic As Double = 0, Optional ByVal Dislocation As Double = 1 / 4) As Dictionary(Of GraphicsBlock, List(Of GraphicsBlock))
        Dim angle As Double = ComponentMath.GetLineAngle(pt1, pt0)

        If ShrinkDic > 0 Then Max = ShrinkProfile(Max, ShrinkDic)
        Dim cadMaxGra As GraphicsBlock = RotateGrap(Max, -angle, pt0)
        '将所有的框全部缩小放入列表2中

        Dim cadAreaList As New List(Of GraphicsBlock)

        For index As Integer = 0 To AreaList.Count - 1
            ' Holes are tested against Max before rotation, so only holes overlapping the possibly
            ' shrunk boundary are kept.
            If Not IsOverGraphy1(Max, AreaList(index)) Then
                Continue For
            Else
                cadAreaList.Add(RotateGrap(AreaList(index), -angle, pt0))
            End If
        Next
        ' For "人字", CutArea turns the entries of cadAreaList a further -45 degrees in place, so
        ' the hole test below compares pieces and holes in the same frame.
        Dim lst As List(Of GraphicsBlock) = CutArea(cadMaxGra, cadAreaList, pt0, lon, wid, str, crackX, crackY, Dislocation)
        '判断分割内部中的方法
        Dim tempDic As New Dictionary(Of Integer, List(Of GraphicsBlock))
        For fillIndex As Integer = 0 To lst.Count - 1
            Dim singleCut As GraphicsBlock = lst(fillIndex)
            For Each cadGraph As GraphicsBlock In cadAreaList
                '判断多边形内部是否有圆弧或直线  
                Dim isIn As Boolean = True
                ' A hole belongs to a piece when both end points of every hole edge pass IsVisible
                ' for that piece. A hole can be recorded for more than one piece.
                For Each g As GraphicsBlock In DirectCast(cadGraph, UnionBlock).data
                    Dim p1, p2 As PointDouble
                    g.GetBegEndPoint(p1, p2)
                    If Not IsVisible(singleCut, p1) OrElse Not IsVisible(singleCut, p2) Then
                        isIn = False
                        Exit For
                    End If
                Next
                If isIn Then
                    If tempDic.ContainsKey(fillIndex) Then
                        ' The gaps are passed as negative values, so hole outlines are offset
                        ' outward instead of inward.
                        tempDic(fillIndex).AddRange(ShrinkProfile(cadGraph, -crackX, -crackY))
                    Else
                        tempDic.Add(fillIndex, ShrinkProfile(cadGraph, -crackX, -crackY))
                    End If

                End If
            Next

        Next
        ' Adding 45 makes the rotation back undo the extra herringbone turn as well as the
        ' direction turn.
        If str = "人字" Then
            angle = angle + 45
        End If
        For Each holeList As List(Of GraphicsBlock) In tempDic.Values
            For hIdx As Integer = 0 To holeList.Count - 1
                holeList(hIdx) = RotateGrap(holeList(hIdx), angle, pt0)
            Next
        Next
        Dim shrinkList As New List(Of GraphicsBlock)
        Dim idx As Integer = 0
        While idx <= lst.Count - 1
            Try
                '***********************************与扣减保护相交的情况
                Dim tempGraphys As List(Of GraphicsBlock) = ShrinkProfile(lst(idx), crackX, crackY)
                If tempGraphys Is Nothing OrElse tempGraphys.Count = 0 Then
                    ' A piece whose shrink gives nothing or throws becomes Nothing and is left out
                    ' of the dictionary.
                    lst(idx) = Nothing
                    idx += 1
                    Continue While
                End If
                tempGraphys = tempGraphys.OrderByDescending(Function(x) x.CalcArea).ToList
                For ix As Integer = 0 To tempGraphys.Count - 1
                    Dim TmpGra As GraphicsBlock = tempGraphys(ix)
                    If ix = 0 Then
                        lst(idx) = RotateGrap(TmpGra, angle, pt0)
                    Else
                        shrinkList.Add(RotateGrap(TmpGra, angle, pt0))
                    End If
                Next
                idx += 1
            Catch ex As Exception
                lst(idx) = Nothing
                idx += 1
            End Try

        End While
        lst.AddRange(shrinkList)
        '所有的图块做完之后整理成字典，使图块与其之间的关系一一对应
        Dim returnDic As New Dictionary(Of GraphicsBlock, List(Of GraphicsBlock))

        ' Only indices below the original piece count can have hole lists.
        For ix As Integer = 0 To lst.Count - 1
            If lst(ix) Is Nothing Then Continue For
            If tempDic.ContainsKey(ix) Then
                returnDic.Add(lst(ix), tempDic(ix))
            Else
                returnDic.Add(lst(ix), Nothing)
            End If
        Next
        Return returnDic
    End Function

    '解决回缩的问题
    Public Shared Function ShrinkProfile(pGra As GraphicsBlock, crackX As Double, crackY As Double) As List(Of GraphicsBlock)
        ' Offsets every edge of pGra by half the gap across it, then intersects the offset lines
        ' to form new closed outlines. Positive gaps move edges inward and negative gaps move them
        ' outward. When offset edges cross edges that are not adjacent, the outline splits into
        ' separate loops, so the result can hold several outlines or none.
        Dim tlst As New List(Of GraphicsBlock)
        Dim lst As New List(Of List(Of PointDouble))
        For Each Gra As GraphicsBlock In DirectCast(pGra, UnionBlock).data
            Dim p1 As New PointDouble
            Dim p2 As New PointDouble
            Gra.GetBegEndPoint(p1, p2)
            Dim pi1 As New PointDouble(p1.X, p1.Y)
            Dim pi2 As New PointDouble(p2.X, p2.Y)
            Dim pi3 As New PointDouble(p1.X, p1.Y)
            Dim pi4 As New PointDouble(p2.X, p2.Y)

            ' The edge direction is kept in whole degrees and folded into 0 to 90, so the offset
            ' depends only on the slope: a 0-degree edge moves by crackY / 2 and a 90-degree edge
            ' by crackX / 2. Example: crackX 10 and crackY 6 give 3 for a horizontal edge and 5
            ' for a vertical one.
            Dim angle As Integer
            angle = ComponentMath.GetLineAngle(p1, p2)
            If angle >= 180 Then '_________________________________统一角度为0-180度之间
                angle = ComponentMath.GetLineAngle(p2, p1)
            End If
            If angle > 90 Then
                angle = angle - 90
            End If
            Dim dblhypotenuse As Double
            dblhypotenuse = (Math.Sin(angle / 180 * Math.PI) * crackX + Math.Cos(angle / 180 * Math.PI) * crackY) / 2

            ' A probe 4 units off the edge, on the side matching the sign of the offset, is tested
            ' against pGra to find which side is inside.
            If dblhypotenuse > 0 Then
                ComponentMath.MoveByCross(p1, p2, 4)
            ElseIf dblhypotenuse < 0 Then
                ComponentMath.MoveByCross(p1, p2, -4)
            End If

            Dim segt As PointDouble = ComponentMath.GetLineArcMiddlePoint(LayerObjectClass.ConstructGraphy(p1, p2))

            ' With a positive gap the edge copy moves toward the inside. Otherwise the test is
            ' reversed, so the copy moves toward the outside.
            If crackX > 0 OrElse crackY > 0 Then
                If IsPointInGraphy(pGra, segt) Then
                    ComponentMath.MoveByCross(pi3, pi4, dblhypotenuse)
                    lst.Add(New PointDouble() {pi3, pi4}.ToList)
                Else
                    ComponentMath.MoveByCross(pi1, pi2, -dblhypotenuse)
                    lst.Add(New PointDouble() {pi1, pi2}.ToList)
                End If
            Else
                If Not IsPointInGraphy(pGra, segt) Then
                    ComponentMath.MoveByCross(pi3, pi4, dblhypotenuse)
                    lst.Add(New PointDouble() {pi3, pi4}.ToList)
                Else
                    ComponentMath.MoveByCross(pi1, pi2, -dblhypotenuse)
                    lst.Add(New PointDouble() {pi1, pi2}.ToList)
                End If
            End If


        Next
        '这里寻找是否存在相交或者重合的线，不存在可以继续求交点分割

        Dim lsts As New List(Of List(Of Integer))

        ' Pairs of offset lines at least two positions apart that cross, or that overlap on the
        ' same line, are recorded. The first and last lines are neighbours around the loop, so
        ' that pair is skipped.
        For idx As Integer = 0 To lst.Count - 1
            For index As Integer = idx + 2 To lst.Count - 1
                If (idx = 0 AndAlso index = lst.Count - 1) Then


                    Continue For
                Else
                    If ComponentMath.IsSectSectBreak(lst(idx)(0), lst(idx)(1), lst(index)(0), lst(index)(1)) OrElse
                (CADComponentMath.IsLineOverLine(lst(idx)(0), lst(idx)(1), lst(index)(0), lst(index)(1)) AndAlso ComponentMath.IsSameLine(lst(idx)(0), lst(idx)(1), lst(index)(0), lst(index)(1))) Then
                        lsts.Add(New Integer() {idx, index}.ToList)
                    End If
                End If
            Next
        Next
        'lst中都是需要求交点的集合

        '将相交的起始位置大于等于idx,小于等于终止位置index的删除
        Dim bokList As New List(Of Dictionary(Of Integer, List(Of PointDouble)))
        Dim tDic As New Dictionary(Of Integer, List(Of PointDouble))
        For inde As Integer = 0 To lst.Count - 1
            tDic.Add(inde, lst(inde))
        Next
        bokList.Add(tDic)

        ' For each recorded pair, the lines strictly between its two indices move out of the first
        ' dictionary holding both and into a new dictionary that also gets the pair's two lines.
        ' Each dictionary thus traces one closed sub-loop.
        If lsts.Count > 0 Then
            For Each li In lsts
                Dim tDic2 As New Dictionary(Of Integer, List(Of PointDouble))
                For Each t In bokList
                    If t.ContainsKey(li(0)) AndAlso t.ContainsKey(li(1)) Then
                        Dim idx As Integer = 0
                        While idx < t.Count
                            Dim tPair As KeyValuePair(Of Integer, List(Of PointDouble)) = t.ToList(idx)
                            If tPair.Key = li(0) OrElse tPair.Key = li(1) Then
                                tDic2.Add(tPair.Key, tPair.Value)
                            Else
                                If tPair.Key > li(0) AndAlso tPair.Key < li(1) Then
                                    tDic2.Add(tPair.Key, tPair.Value)
                                    t.Remove(tPair.Key)
                                    Continue While
                                End If
                            End If
                            idx += 1
                        End While
                        Exit For
                    End If
                Next
                bokList.Add(tDic2)
            Next
        End If

        For Each Dic In bokList
            Dim lst2 As New List(Of PointDouble)
            'dic 求交点
            For idx As Integer = 0 To Dic.Values.ToList.Count - 1
                Dim index2 As Integer = idx + 1
                If index2 = Dic.Values.ToList.Count Then index2 = 0
                If CADComponentMath.IsLineOverLine(Dic.Values.ToList.Item(idx)(0), Dic.Values.ToList.Item(idx)(1), Dic.Values.ToList.Item(index2)(0), Dic.Values.ToList.Item(index2)(1)) AndAlso
                            ComponentMath.IsSameLine(Dic.Values.ToList.Item(idx)(0), Dic.Values.ToList.Item(idx)(1), Dic.Values.ToList.Item(index2)(0), Dic.Values.ToList.Item(index2)(1)) Then
                    Continue For
                End If

                Dim pt As PointDouble = ComponentMath.GetTowLineIntersecPt(Dic.Values.ToList.Item(idx)(0), Dic.Values.ToList.Item(idx)(1), Dic.Values.ToList.Item(index2)(0), Dic.Values.ToList.Item(index2)(1))
                lst2.Add(pt)
            Next

            Dim b As Boolean = True

            ' When the outline was split, a sub-loop is dropped if any vertex lies outside pGra's
            ' bounding box shrunk by a quarter of the gap.
            If bokList.Count > 1 Then
                For Each tp In lst2
                    If tp.X > pGra.DblMbr.XMax - crackX / 4 OrElse tp.X < pGra.DblMbr.XMin + crackX / 4 OrElse tp.Y > pGra.DblMbr.YMax - crackY / 4 OrElse tp.Y < pGra.DblMbr.YMin + crackY / 4 Then
                        b = False
                    End If
                Next
            End If
            If b Then
                ' The first vertex is repeated so the polyline is closed.
                lst2.Add(lst2(0))
                Dim Gra As GraphicsBlock = LayerObjectClass.ConstructGraphy1(lst2.ToArray)
                tlst.Add(Gra)
            End If
        Next
        Return tlst
    End Function

    ''' <summary>
    ''' Moves every edge of pGra by dic toward whichever side puts the moved edge's midpoint inside
    ''' pGra, so the sign of dic does not choose the direction. Consecutive moved lines are then
    ''' intersected into one closed outline. Example: a 1000 by 600 rectangle with dic 50 becomes
    ''' 900 by 500.
    ''' </summary>
    Public Shared Function ShrinkProfile(pGra As GraphicsBlock, dic As Double) As GraphicsBlock
        Dim lst As New List(Of List(Of PointDouble))
        For Each Gra As GraphicsBlock In DirectCast(pGra, UnionBlock).data
            Dim p1 As New PointDouble
            Dim p2 As New PointDouble
            Gra.GetBegEndPoint(p1, p2)
            ComponentMath.MoveByCross(p1, p2, dic)
            Dim segt As PointDouble = ComponentMath.GetLineArcMiddlePoint(LayerObjectClass.ConstructGraphy(p1, p2))
            If IsPointInGraphy(pGra, segt) Then
                lst.Add(New PointDouble() {p1, p2}.ToList)
            Else
                Gra.GetBegEndPoint(p1, p2)
                ComponentMath.MoveByCross(p1, p2, -dic)
                lst.Add(New PointDouble() {p1, p2}.ToList)
            End If
        Next
        Dim plst As New List(Of PointDouble)
        For index As Integer = 0 To lst.Count - 1
            Dim index2 As Integer = index + 1
            If index2 = lst.Count Then
                index2 = 0
            End If
            ' Each vertex is the intersection of one moved line with the next, wrapping from the
            ' last line to the first.
            plst.Add(ComponentMath.GetTowLineIntersecPt(lst(index)(0), lst(index)(1), lst(index2)(0), lst(index2)(1)))
        Next
        plst.Add(plst(0))

        Return LayerObjectClass.ConstructGraphy1(plst.ToArray)
    End Function

    ''' <summary>
    ''' Builds a new polyline from Max's ordered points, each rotated by angle degrees about pt0;
    ''' Max must be a UnionBlock.
    ''' </summary>
    Public Shared Function RotateGrap(Max As GraphicsBlock, angle As Double, pt0 As PointDouble) As GraphicsBlock
        Dim pts() As PointDouble = Nothing
        LayerObjectClass.UnionTransOrderPs(DirectCast(Max, UnionBlock), pts)
        Dim lst As New List(Of PointDouble)
        For Each pt As PointDouble In pts
            ComponentMath.RotatePoint(pt, angle, pt0)
            lst.Add(pt)
        Next
        Return LayerObjectClass.ConstructGraphy1(lst.ToArray)
    End Function

End Class
