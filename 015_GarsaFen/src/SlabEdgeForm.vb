' Lets the user pick two horizontal Revit floors whose plan outlines touch, works out how their
' top and bottom elevations differ, and collects connection dimensions for an external-event
' handler. InitData creates the handler and then runs ReSel2. The pick methods filter floors by
' category according to m_funName, and JudgeType validates the pair, fills both BoardInfo fields
' and returns a ConnectionMode. That mode then drives which text boxes show, ReadXmlProperty
' restores saved values for the same floor pair, and GetTwoFloorHeightDifference passes the
' elevation gaps to the handler. btnOK_Click converts the entered values onto m_Handler, saves
' them through SetXmlProperty and raises m_Event, so the model is changed by the handler and not
' by the form.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ProjectXmlAndImge
Imports RevitGeometryLib
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib
Imports Graphics2DLib
Imports ComponentFunctionLib

''' <summary>
''' The form and m_Handler point at each other: the form fills the handler's fields and sets
''' handler.sef to itself before raising the event.
''' </summary>
Public Class SlabEdgeForm
    ''' <summary>
    ''' These three are read throughout the class but never assigned in it, so whoever creates the
    ''' form must set them before InitData runs a pick.
    ''' </summary>
    Public m_fdoc As Document
    Public m_fuiApp As UIApplication
    Public m_fapp As Autodesk.Revit.ApplicationServices.Application

    ''' <summary>
    ''' m_Handler must exist before any pick method runs, because a successful selection writes
    ''' mode, board data and heights straight into it.
    ''' </summary>
    Public m_Handler As CreateSlabEdgeHandler
    Public m_Event As ExternalEvent

    ''' <summary>
    ''' m_DelElems is only cleared, in JudgeType when the two outlines produce overlap pieces.
    ''' </summary>
    Public m_DelElems As New List(Of Element)
    ''' <summary>
    ''' m_mode holds the result of the latest JudgeType. btnOK_Click uses it to choose which text
    ''' boxes to read, and ConnectionMode.None makes OK do nothing.
    ''' </summary>
    Public m_mode As ConnectionMode

    ''' <summary>
    ''' An empty m_funName means raft mode, which uses category id -2001300 and
    ''' BaseFloorSlabEdgeSet.xml. "升降板连接" uses category id -2000032 and FloorSlabEdgeSet.xml.
    ''' CheckFloors overwrites this value from the picked floors.
    ''' </summary>
    Public m_funName As String = "" '记录执行的方法名是升降板连接还是筏板连接

    ''' <summary>
    ''' Both fields are filled ByRef by JudgeType only after every check passes, so a rejected pair
    ''' leaves the previous pair's data in place.
    ''' </summary>
    Dim m_boardInfo1 As BoardInfo
    Dim m_boardInfo2 As BoardInfo

    Public Sub InitData(ByRef isexit As Boolean)

        ' Fresh shared collections are set up before picking, and a successful selection sets them
        ' back to Nothing.
        MemoryProperDataClass.colComponentAreaGraphy = New Collection
        MemoryProperDataClass.colComponentLineGraphy = New Collection
        MemoryProperDataClass.colComponentProper = New Collection

        ' The handler is created before ReSel2 because ReSel2 assigns m_Handler fields as soon as
        ' the pair is accepted.
        m_Handler = New CreateSlabEdgeHandler

        ReSel2(True)


        m_Event = ExternalEvent.Create(m_Handler)

        ' m_funName is non-empty only if CheckFloors saw category -2000032 on the last picked
        ' floor, and only then is the handler's funName set.
        If m_funName <> "" Then
            m_Handler.funName = "升降板连接体"
        End If

        m_Handler.sef = Me
    End Sub



    ''' <summary>
    '''  重选二次选择
    ''' </summary>
    Public Sub ReSel()

        ' Same flow as ReSel2, but it goes through PickFloors, which filters by the current
        ' m_funName and counts cancellations instead of returning quietly.
        MemoryProperDataClass.colComponentAreaGraphy = New Collection
        MemoryProperDataClass.colComponentLineGraphy = New Collection
        MemoryProperDataClass.colComponentProper = New Collection

        ' The form is minimized so the Revit view is reachable during PickObjects, and it is
        ' restored afterwards on every path.
        WindowState = FormWindowState.Minimized
        Dim eleList As List(Of ElementId) = PickFloors()
        WindowState = FormWindowState.Normal

        Dim listFloor As List(Of Element) = FilterFloors(eleList)
        ' An empty result with cancelCount still 0 means floors were picked but none had the
        ' required category, so it prompts again. Once the user has cancelled a pick, cancelCount
        ' is above 0 and the form closes with mode None.
        If listFloor.Count = 0 Then
            If m_funName = "升降板连接" Then
                If cancelCount = 0 Then
                    ReSel()
                Else
                    m_mode = ConnectionMode.None
                    Me.Close()
                End If
            Else
                If cancelCount = 0 Then
                    ReSel()
                Else
                    m_mode = ConnectionMode.None
                    Me.Close()
                End If
            End If
        Else
            Dim str1 As String = ""
            ' str1 carries JudgeType's reason for rejecting the pair; an empty reason shows no
            ' message.
            m_mode = JudgeType(listFloor, m_boardInfo1, m_boardInfo2, str1)

            If m_mode = ConnectionMode.None Then
                If str1 <> "" Then
                    MessageBox.Show(str1, "提示")
                End If
            Else

                m_Handler.mode = m_mode
                m_Handler.boardInfo1 = m_boardInfo1
                m_Handler.boardInfo2 = m_boardInfo2

                LoadSettingTypeInfo(m_mode)

                ReadXmlProperty()

                GetTwoFloorHeightDifference()

                MemoryProperDataClass.colComponentAreaGraphy = Nothing
                MemoryProperDataClass.colComponentLineGraphy = Nothing
                MemoryProperDataClass.colComponentProper = Nothing

            End If


        End If
    End Sub
    ''' <summary>
    ''' With ischeck True (from InitData), CheckFloors decides m_funName from the picked floors.
    ''' With False (from Button1), the current m_funName is kept and the failure message names the
    ''' required slab kind.
    ''' </summary>
    Public Sub ReSel2(ByVal ischeck As Boolean)
        MemoryProperDataClass.colComponentAreaGraphy = New Collection
        MemoryProperDataClass.colComponentLineGraphy = New Collection
        MemoryProperDataClass.colComponentProper = New Collection

        WindowState = FormWindowState.Minimized
        ' eleList is a shared field, so each recursive retry starts from an empty list.
        Me.eleList.Clear()
        Dim peids As New List(Of Reference)
        ' PickObjects throws when the user cancels the pick, so the form is restored and the
        ' method returns with the earlier state untouched.
        Try
            peids = m_fuiApp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New FloorSelectFilter2, "选择板")

        Catch ex As System.Exception
            WindowState = FormWindowState.Normal
            Return
        End Try

        For Each elemRef As Reference In peids
            Dim pElem As Element = m_fdoc.GetElement(elemRef.ElementId)

            ' Only Floor elements are kept; the category check comes later in FilterFloors.
            If pElem Is Nothing OrElse TypeOf pElem IsNot Floor Then
                Continue For
            End If
            eleList.Add(elemRef.ElementId)
        Next
        If eleList.Count < 2 Then
            MessageBox.Show("请选择两块类型相同的板", "提示")
            ' The recursive call prompts again and fills the shared eleList. On return this call
            ' ends, since the recursive call has already run the checks below.
            ReSel2(ischeck)
            Return
        End If
        ' CheckFloors must run before FilterFloors, because FilterFloors keeps only floors of the
        ' category that m_funName implies.
        If ischeck Then
            CheckFloors(eleList)
        End If

        Dim listFloor As List(Of Element) = FilterFloors(eleList)
        ' Example: floor A has category -2000032 and floor B has another category, with B picked
        ' last. CheckFloors sets m_funName to "", FilterFloors keeps only B, the count is 1, and
        ' the "same type" message leads to a new pick.
        If listFloor.Count < 2 Then
            If ischeck Then
                MessageBox.Show("请选择两块相同类型的板", "提示")
            Else
                If m_funName = "升降板连接" Then
                    MessageBox.Show("请选择两块现浇板", "提示")
                Else
                    MessageBox.Show("请选择两块筏板", "提示")
                End If

            End If
            ReSel2(ischeck)
            Return
        End If
        ' The form is restored only once two floors of one category are in hand; the retry paths
        ' leave restoring to the recursive call.
        WindowState = FormWindowState.Normal


        Dim str1 As String = ""
        m_mode = JudgeType(listFloor, m_boardInfo1, m_boardInfo2, str1)

        If m_mode = ConnectionMode.None Then
            If str1 <> "" Then
                MessageBox.Show(str1, "提示")
            End If
        Else

            ' The handler receives the mode and both boards now, because the event is raised later
            ' from btnOK_Click.
            m_Handler.mode = m_mode
            m_Handler.boardInfo1 = m_boardInfo1
            m_Handler.boardInfo2 = m_boardInfo2

            ' ReadXmlProperty needs both BoardInfo fields for the id-pair lookup, so it runs after
            ' JudgeType. GetTwoFloorHeightDifference also needs both and returns early without
            ' them.
            LoadSettingTypeInfo(m_mode)

            ReadXmlProperty()

            GetTwoFloorHeightDifference()

            MemoryProperDataClass.colComponentAreaGraphy = Nothing
            MemoryProperDataClass.colComponentLineGraphy = Nothing
            MemoryProperDataClass.colComponentProper = Nothing

        End If
    End Sub

    ''' <summary>
    ''' 选择两个板
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PickFloors() As List(Of ElementId)
        ' Returns the ids of picked floors whose category matches m_funName. A cancel gives an
        ' empty list and raises cancelCount by one.
        Dim eids As New List(Of ElementId)()
        Dim peids As New List(Of Reference)

        Try
            peids = m_fuiApp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New FloorSelectFilter2, "选择板")
        Catch ex As System.Exception
            cancelCount += 1
            Return eids
        End Try

        Dim pElem As Element = Nothing
        Dim strMsg As String = String.Empty

        For Each elemRef As Reference In peids
            pElem = m_fdoc.GetElement(elemRef.ElementId)

            If pElem Is Nothing OrElse TypeOf pElem IsNot Floor Then
                Continue For
            End If

            ' A Floor of the wrong category is skipped and counted in typeCount, so a single
            ' warning covers all of them after the loop.
            If m_funName = "升降板连接" Then
                If pElem.Category.Id.IntegerValue <> -2000032 Then
                    typeCount += 1
                    Continue For
                End If
            Else
                If pElem.Category.Id.IntegerValue <> -2001300 Then
                    typeCount += 1
                    Continue For
                End If
            End If
            eids.Add(elemRef.ElementId)
        Next

        ' typeCount is reset right after the warning, so the next pick starts counting from zero.
        If typeCount <> 0 Then
            MessageBox.Show("请检查板是否分类！", "提示")
            typeCount = 0
        End If

        Return eids
    End Function

    ''' <summary>
    ''' Each valid floor overwrites m_funName and the form caption, so the last Floor in the list
    ''' decides the mode.
    ''' </summary>
    Private Sub CheckFloors(SelectElemIds As List(Of ElementId))
        Dim pElem As Element = Nothing

        Dim eids As New List(Of ElementId)()
        For Each elemId In SelectElemIds

            pElem = m_fdoc.GetElement(elemId)

            If pElem Is Nothing OrElse TypeOf pElem IsNot Floor Then
                Continue For
            End If

            If pElem.Category.Id.IntegerValue = -2000032 Then
                m_funName = "升降板连接"
                Text = "升降板连接"
            Else
                m_funName = ""
                Text = "筏板连接"

            End If
        Next

    End Sub

    ''' <summary>
    ''' Same category filter as FilterFloors, but it returns ids instead of elements.
    ''' </summary>
    Private Function SelectFloors(SelectElemIds As List(Of ElementId)) As List(Of ElementId)
        Dim pElem As Element = Nothing
        Dim strMsg As String = String.Empty

        Dim eids As New List(Of ElementId)()
        For Each elemId In SelectElemIds

            pElem = m_fdoc.GetElement(elemId)

            If pElem Is Nothing OrElse TypeOf pElem IsNot Floor Then
                Continue For
            End If

            If m_funName = "升降板连接" Then
                If pElem.Category.Id.IntegerValue <> -2000032 Then
                    Continue For
                End If
            Else
                If pElem.Category.Id.IntegerValue <> -2001300 Then
                    Continue For
                End If
            End If
            eids.Add(elemId)
        Next

        Return eids
    End Function

    ''' <summary>
    ''' Returns the Floor elements whose category matches m_funName; Nothing or an empty list gives
    ''' an empty result.
    ''' </summary>
    Private Function FilterFloors(selectionIds As List(Of ElementId)) As List(Of Element)
        Dim elems As New List(Of Element)()
        If selectionIds Is Nothing OrElse selectionIds.Count = 0 Then
            Return elems
        End If

        Dim pElem As Element = Nothing
        Dim strMsg As String = String.Empty

        For Each elemId In selectionIds

            pElem = m_fdoc.GetElement(elemId)

            If pElem Is Nothing OrElse TypeOf pElem IsNot Floor Then
                Continue For
            End If

            If m_funName = "升降板连接" Then
                If pElem.Category.Id.IntegerValue <> -2000032 Then
                    Continue For
                End If
            Else
                If pElem.Category.Id.IntegerValue <> -2001300 Then
                    Continue For
                End If
            End If

            elems.Add(pElem)
        Next

        Return elems
    End Function


    ''' <summary>
    ''' Accepts exactly two floors that are both near-horizontal, touch in plan and differ in
    ''' elevation. It may offer to replace existing slab edges and classifies the pair by which
    ''' faces differ. Any rejection returns None with a reason in str, and boardInfo1/boardInfo2 are
    ''' filled only on success.
    ''' </summary>
    Private Function JudgeType(listFloor As List(Of Element), ByRef boardInfo1 As BoardInfo, ByRef boardInfo2 As BoardInfo,
                               ByRef str As String) As ConnectionMode
        If listFloor Is Nothing OrElse listFloor.Count <> 2 Then
            Return ConnectionMode.None
        End If

        '相邻的板应该都是都是水平构件，并且构件的倾斜程度相同
        '1.1.
        Dim floor1 = CType(listFloor(0), Floor)
        ' GetBoardXS returns 1/cos of the tilt, so 0.01 admits tilts up to about 8 degrees: 8°
        ' gives 1.0098 and passes, while 9° gives 1.0125 and is rejected.
        Dim xs1 As Double = GetBoardXS(m_fdoc, m_fapp, floor1)
        If Math.Abs(xs1 - 1) >= 0.01 Then
            str = "相邻板应均为水平构件"
            Return ConnectionMode.None
        End If

        Dim floor1Updheight As Double = 0
        Dim floor1Downheight As Double = 0

        ' Top and bottom elevations come back through ByRef arguments and are compared below with
        ' a tolerance of 1.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_fdoc, floor1, floor1Updheight, floor1Downheight)

        Dim floor1Graphy As GraphicsBlock = Nothing
        Graphics2D.GetBoardGraphy(m_fdoc, m_fuiApp.Application, floor1, floor1Graphy)

        Dim floor2 = CType(listFloor(1), Floor)
        Dim xs2 As Double = GetBoardXS(m_fdoc, m_fapp, floor2)
        If Math.Abs(xs2 - 1) >= 0.01 Then
            str = "相邻板应均为水平构件"
            Return ConnectionMode.None
        End If

        Dim floor2Updheight As Double = 0
        Dim floor2Downheight As Double = 0

        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_fdoc, floor2, floor2Updheight, floor2Downheight)

        Dim floor2Graphy As GraphicsBlock = Nothing
        Graphics2D.GetBoardGraphy(m_fdoc, m_fuiApp.Application, floor2, floor2Graphy)

        '两块板俯视投影需相切(不相交也不包含)

        If Not OverlayClass.IsOverGraphy(floor1Graphy, floor2Graphy) OrElse
            (OverlayClass.IsOverGraphy(floor1Graphy, floor2Graphy) AndAlso
             OverlayClass.IsOverGraphy1(floor1Graphy, floor2Graphy)) OrElse
            (LayerObjectClass.IsFullContain(floor1Graphy, floor2Graphy)) OrElse
             LayerObjectClass.IsFullContain(floor2Graphy, floor1Graphy) Then
            '绘制了开间的不能布置板件之间的连接件
            str = "两块板俯视投影需相切"
            Return ConnectionMode.None
        End If
        '判断俯视投影的阅读
        '1.2.
        If Math.Abs(floor1Updheight - floor2Updheight) < 1 AndAlso
            Math.Abs(floor1Downheight - floor2Downheight) < 1 Then
            '两块相邻的板必须要有高差
            str = "两块相邻的板必须要有高差"
            Return ConnectionMode.None
        End If


        '1.3 是否要布置处筏板连接
        Dim intersectGraphy As GraphicsBlock() = Nothing
        ' intersectGraphy stays Nothing when the outlines yield no overlap pieces, and then the
        ' existing-edge check is skipped.
        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, floor1Graphy, floor2Graphy, intersectGraphy)
        Dim havedAddIntersectLine As Boolean = False

        Dim lstFloor As List(Of Element) = New List(Of Element)
        Dim lstSlabEdge As List(Of Element) = New List(Of Element)
        Dim lstNewSlabEdge As List(Of Element) = New List(Of Element)

        ' Despite its name, lstNewSlabEdge holds the two floors without duplicates. DeleteSlabEdge
        ' uses it to unjoin them.
        For Each fl As Element In listFloor
            If Not lstNewSlabEdge.Contains(fl) Then
                lstNewSlabEdge.Add(fl)
            End If
        Next

        If intersectGraphy IsNot Nothing Then
            m_DelElems.Clear()
            ' This is a bounding-box query, so it finds slab edges whose boxes meet floor1's box,
            ' not only those on the shared boundary. It can return Nothing.
            lstSlabEdge = GetIntersectElementWithoutExpend(m_fdoc, floor1, BuiltInCategory.OST_EdgeSlab)

            Dim length As Double = 0
            ' A piece counts as already covered when the parts of it inside some edge's top
            ' outline add up to its full length or fall short by less than 2. Example: a piece of
            ' length 3000 with 2999 covered counts as covered.
            For Each graphy In intersectGraphy
                length = graphy.CalcLen
                If lstSlabEdge IsNot Nothing AndAlso lstSlabEdge.Count > 0 Then
                    Dim areaGraphy1 As GraphicsBlock = Nothing
                    For Each edgeElem As SlabEdge In lstSlabEdge
                        ' If the top outline is missing, the general area outline is tried, and an
                        ' edge with neither is skipped.
                        areaGraphy1 = CalcGeometry2D.GetLowestTopestAreaGraphy(m_fdoc, m_fapp, edgeElem).topestGraphy

                        If areaGraphy1 Is Nothing Then
                            MemoryProperDataClass.GetComponentAreaGraphy(m_fdoc, m_fapp, edgeElem, areaGraphy1)
                        End If

                        If areaGraphy1 Is Nothing Then
                            Continue For
                        End If

                        Dim writeGraphyArray As GraphicsBlock() = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, graphy, areaGraphy1, writeGraphyArray)

                        If writeGraphyArray Is Nothing Then
                            Continue For
                        End If

                        Dim totalLen As Double = 0

                        For Each writeGraphy In writeGraphyArray
                            totalLen = totalLen + writeGraphy.CalcLen()
                        Next

                        If totalLen >= length OrElse Math.Abs(totalLen - length) < 2 Then
                            havedAddIntersectLine = True
                            Exit For
                        End If
                    Next

                End If

                If havedAddIntersectLine = True Then
                    Exit For
                End If
            Next

        End If

        ' Overwriting unjoins the floors and deletes the found edges before classification goes
        ' on. Declining closes the form when IsFromOpen holds and rejects the pair.
        If havedAddIntersectLine Then
            Dim buildEdgeJion = False

            If m_funName = "" Then
                If MsgBox("该位置已存在筏板连接,是否覆盖？", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    DeleteSlabEdge(m_fdoc, lstNewSlabEdge, lstSlabEdge)
                Else
                    If GeometryClass.IsFromOpen(Me) Then
                        Me.Close()
                    End If
                    Return ConnectionMode.None
                End If

            Else
                If MsgBox("该位置已存在升降板连接,是否覆盖？", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    DeleteSlabEdge(m_fdoc, lstNewSlabEdge, lstSlabEdge)
                Else
                    If GeometryClass.IsFromOpen(Me) Then
                        Me.Close()
                    End If
                    Return ConnectionMode.None
                End If
            End If

        End If

        ' Both BoardInfo objects are built only here, after every rejection path has returned.
        boardInfo1 = New BoardInfo()
        boardInfo1.floor = floor1
        boardInfo1.upheight = floor1Updheight
        boardInfo1.downheight = floor1Downheight
        boardInfo1.boardAreaGraphy = floor1Graphy
        boardInfo1.xs = xs1

        boardInfo2 = New BoardInfo()
        boardInfo2.floor = floor2
        boardInfo2.upheight = floor2Updheight
        boardInfo2.downheight = floor2Downheight
        boardInfo2.boardAreaGraphy = floor2Graphy
        boardInfo2.xs = xs2


        ' Example: tops 3000/2700 with bottoms 2800/2500 gives UnEqual, and tops 3000/2700 with
        ' equal bottoms gives BottomEqual. A difference of exactly 1 passes the earlier equality
        ' test but matches no branch here, so None comes back with an empty str and no message
        ' appears.
        If Math.Abs(floor1Updheight - floor2Updheight) > 1 AndAlso
            Math.Abs(floor1Downheight - floor2Downheight) > 1 Then
            '不等高
            Return ConnectionMode.UnEqual
        ElseIf Math.Abs(floor1Updheight - floor2Updheight) > 1 Then
            Return ConnectionMode.BottomEqual
        ElseIf Math.Abs(floor1Downheight - floor2Downheight) > 1 Then
            Return ConnectionMode.TopEqual
        End If

        Return ConnectionMode.None
    End Function

    ''' <summary>
    ''' Runs in a single transaction: every pair in newLst is unjoined first, then each element in
    ''' listSlabEdge is deleted, and everything commits together.
    ''' </summary>
    Public Sub DeleteSlabEdge(doc As Document, newLst As List(Of Element), listSlabEdge As List(Of Element))

        Dim edgeItem As SlabEdge = Nothing
        Using trans As New Transaction(doc, "删除之前布置的线")
            trans.Start()


            ' The j loop starts at i + 1, so each unordered pair is checked once.
            For i = 0 To newLst.Count - 1
                Dim fl As Element = newLst.Item(i)
                '判断之前生成的是洞口还是边缘；
                For j = i + 1 To newLst.Count - 1
                    Dim fl2 As Element = newLst.Item(j)
                    If JoinGeometryUtils.AreElementsJoined(m_fdoc, fl, fl2) Then
                        '已连接 执行切割回退
                        JoinGeometryUtils.UnjoinGeometry(m_fdoc, fl, fl2)
                    End If
                Next
            Next

            For Each elem In listSlabEdge
                doc.Delete(elem.Id)
            Next

            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Shows only the text boxes that btnOK_Click reads for the mode, along with the matching
    ''' picture. None leaves the controls as they were.
    ''' </summary>
    Private Sub LoadSettingTypeInfo(connMode As ConnectionMode)
        Select Case connMode
            Case ConnectionMode.None
            Case ConnectionMode.UnEqual
                txtBottomEqual.Visible = False
                txtTopEqualAng.Visible = False
                txtTopEqualDown.Visible = False
                txtUnEqualAng.Visible = True
                txtUnEqualDown.Visible = True
                txtUnEqualUp.Visible = True
                pboxImage.Image = My.Resources.Resources.顶底不平板
            Case ConnectionMode.TopEqual
                txtBottomEqual.Visible = False
                txtUnEqualAng.Visible = False
                txtUnEqualDown.Visible = False
                txtUnEqualUp.Visible = False
                txtTopEqualAng.Visible = True
                txtTopEqualDown.Visible = True
                pboxImage.Image = My.Resources.Resources.顶平板
            Case ConnectionMode.BottomEqual
                txtTopEqualAng.Visible = False
                txtTopEqualDown.Visible = False
                txtUnEqualAng.Visible = False
                txtUnEqualDown.Visible = False
                txtUnEqualUp.Visible = False
                txtBottomEqual.Visible = True
                pboxImage.Image = My.Resources.Resources.底平板
        End Select
    End Sub


    ''' <summary>
    ''' 求取两个板之间的高度差
    ''' </summary>
    Private Sub GetTwoFloorHeightDifference()
        ' Example: tops 3000 and 2695.2 give 304.8 / 304.8 = 1.0 for topHeight. Dividing by 304.8
        ' turns millimetres into the feet that the Revit API uses for length.
        If m_boardInfo1 Is Nothing OrElse m_boardInfo2 Is Nothing Then
            Return
        End If

        m_Handler.topHeight = Math.Abs(m_boardInfo1.upheight - m_boardInfo2.upheight) / 304.8
        m_Handler.bottomHeight = Math.Abs(m_boardInfo1.downheight - m_boardInfo2.downheight) / 304.8
    End Sub

    ''' <summary>
    ''' cancelCount is only ever increased, by PickFloors on a cancel, so after one cancel an empty
    ''' ReSel result closes the form.
    ''' </summary>
    Public cancelCount As Integer = 0
    Public typeCount As Integer = 0

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' A blank or non-numeric box leaves the handler's earlier value in place. Lengths are
        ' divided by 304.8 (300 becomes about 0.984), and angles become radians (90 becomes about
        ' 1.5708).
        Select Case m_mode
            Case ConnectionMode.None
                Return
            Case ConnectionMode.BottomEqual
                If txtBottomEqual.Text IsNot Nothing AndAlso txtBottomEqual.Text.Length > 0 Then
                    If IsNumeric(txtBottomEqual.Text) Then
                        ' In BottomEqual mode the single visible box feeds topExtendLen.
                        m_Handler.topExtendLen = CDbl(txtBottomEqual.Text) / 304.8
                    End If

                End If
            Case ConnectionMode.TopEqual
                If txtTopEqualDown.Text IsNot Nothing AndAlso txtTopEqualDown.Text.Length > 0 Then
                    If IsNumeric(txtTopEqualDown.Text) Then
                        m_Handler.bottomExtendLen = CDbl(txtTopEqualDown.Text) / 304.8
                    End If

                End If

                If txtTopEqualAng.Text IsNot Nothing AndAlso txtTopEqualAng.Text.Length > 0 Then
                    If IsNumeric(txtTopEqualAng.Text) Then
                        m_Handler.ang = CDbl(txtTopEqualAng.Text) * Math.PI / 180
                    End If
                End If
            Case ConnectionMode.UnEqual
                If txtUnEqualAng.Text IsNot Nothing AndAlso txtUnEqualAng.Text.Length > 0 Then
                    If IsNumeric(txtUnEqualAng.Text) Then
                        m_Handler.ang = CDbl(txtUnEqualAng.Text) * Math.PI / 180
                    End If
                End If

                If txtUnEqualDown.Text IsNot Nothing AndAlso txtUnEqualDown.Text.Length > 0 Then
                    If IsNumeric(txtUnEqualDown.Text) Then
                        m_Handler.bottomExtendLen = CDbl(txtUnEqualDown.Text) / 304.8
                    End If
                End If

                If txtUnEqualUp.Text IsNot Nothing AndAlso txtUnEqualUp.Text.Length > 0 Then
                    If IsNumeric(txtUnEqualUp.Text) Then
                        m_Handler.topExtendLen = CDbl(txtUnEqualUp.Text) / 304.8
                    End If
                End If
        End Select

        ' Values are saved before the event is raised, so the next pick of the same pair shows
        ' them again.
        SetXmlProperty()

        DialogResult = DialogResult.OK

        oldAngel_value = txtUnEqualAng.Text
        m_Handler.sef = Me
        ' Raise only queues the request; the handler runs later in Revit's API context and reaches
        ' the form through sef.
        m_Event.Raise()
    End Sub

    ''' <summary>
    ''' These hold the last accepted text of each box for the Leave handlers to fall back on. Both
    ''' angle boxes share oldAngel_value.
    ''' </summary>
    Public oldAngel_value As String = "" '记录上一次的角度值 当输入错误时
    Public oldUp As String = "300" '记录上一次的上边距值 当输入错误时
    Public oldDw As String = "300" '记录上一次的下边距值 当输入错误时
    Public oldBt As String = "300"
    Public oldTp As String = "300"
    ''' <summary>
    ''' eleList is shared across ReSel2's recursive retries and is cleared at the start of each one.
    ''' </summary>
    Public eleList As New List(Of ElementId)

    ''' <summary>
    ''' 1.读取xml，获取上次的数据，然后加到文本框中
    ''' </summary>
    Private Sub ReadXmlProperty()
        ' The file sits in PropertyConfig beside the running assembly and is chosen by m_funName.
        ' A Param matches when its id1/id2 equal the two floor ids in either order, and the first
        ' match fills all six boxes. With no match, the boxes keep their current text.
        Dim FileName As String = ""

        If m_funName = "" Then
            FileName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\" & "BaseFloorSlabEdgeSet.xml"
        Else
            FileName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\" & "FloorSlabEdgeSet.xml"
        End If


        Dim xmlDoc As New XmlDocument()

        Dim docConfigLib1 As New docConfigLib()

        xmlDoc = docConfigLib1.loadXml(FileName)
        Dim xmlEle As XmlElement = xmlDoc.DocumentElement
        Dim nList As XmlNodeList = xmlEle.GetElementsByTagName("Param")

        Dim id1 As String = String.Empty
        Dim id2 As String = String.Empty
        Dim isExist = False

        For Each xmlele1 As XmlElement In nList
            id1 = xmlele1.GetAttribute("id1")
            id2 = xmlele1.GetAttribute("id2")
            If id1 = "" OrElse id2 = "" Then
                Continue For
            End If

            If m_boardInfo1 Is Nothing OrElse m_boardInfo2 Is Nothing Then
                Continue For
            End If

            Dim isSame As Boolean = ((id1.Equals(m_boardInfo1.floor.Id.IntegerValue.ToString()) AndAlso id2.Equals(m_boardInfo2.floor.Id.IntegerValue.ToString())) OrElse (id2.Equals(m_boardInfo1.floor.Id.IntegerValue.ToString()) AndAlso id1.Equals(m_boardInfo2.floor.Id.IntegerValue.ToString())))

            If isSame Then
                isExist = True
                ' This attribute-to-box mapping must stay identical to the one in SetXmlProperty,
                ' or saved values will come back in the wrong boxes.
                txtUnEqualUp.Text = xmlele1.GetAttribute("topLen1")
                txtBottomEqual.Text = xmlele1.GetAttribute("topLen2")
                txtTopEqualAng.Text = xmlele1.GetAttribute("ang1")
                txtUnEqualAng.Text = xmlele1.GetAttribute("ang2")
                txtUnEqualDown.Text = xmlele1.GetAttribute("bottomLen1")
                txtTopEqualDown.Text = xmlele1.GetAttribute("bottomLen2")
                Exit For
            End If


        Next

    End Sub

    ''' <summary>
    ''' 录入xml
    ''' </summary>
    Private Sub SetXmlProperty()

        ' Updates the Param for this floor pair in place, or appends a new one holding both ids
        ' and all six box texts.
        Dim FileName As String = ""

        If m_funName = "" Then
            FileName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\" & "BaseFloorSlabEdgeSet.xml"
        Else
            FileName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\" & "FloorSlabEdgeSet.xml"
        End If

        Dim xmlDoc As New XmlDocument()

        Dim docConfigLib1 As New docConfigLib()

        xmlDoc = docConfigLib1.loadXml(FileName)
        Dim xmlEle As XmlElement = xmlDoc.DocumentElement
        Dim nList As XmlNodeList = xmlEle.GetElementsByTagName("Param")

        Dim id1 As String = String.Empty
        Dim id2 As String = String.Empty
        Dim isExist = False

        For Each xmlele1 As XmlElement In nList
            id1 = xmlele1.GetAttribute("id1")
            id2 = xmlele1.GetAttribute("id2")
            If id1 = "" OrElse id2 = "" Then
                Continue For
            End If

            If m_boardInfo1 Is Nothing AndAlso m_boardInfo2 Is Nothing Then
                Continue For
            End If

            Dim isSame As Boolean = ((id1.Equals(m_boardInfo1.floor.Id.IntegerValue.ToString()) AndAlso id2.Equals(m_boardInfo2.floor.Id.IntegerValue.ToString())) OrElse (id2.Equals(m_boardInfo1.floor.Id.IntegerValue.ToString()) AndAlso id1.Equals(m_boardInfo2.floor.Id.IntegerValue.ToString())))

            If isSame Then
                isExist = True
                xmlele1.SetAttribute("topLen1", txtUnEqualUp.Text)
                xmlele1.SetAttribute("topLen2", txtBottomEqual.Text)
                xmlele1.SetAttribute("ang1", txtTopEqualAng.Text)
                xmlele1.SetAttribute("ang2", txtUnEqualAng.Text)
                xmlele1.SetAttribute("bottomLen1", txtUnEqualDown.Text)
                xmlele1.SetAttribute("bottomLen2", txtTopEqualDown.Text)
                Exit For
            End If

        Next

        If Not isExist Then
            If m_boardInfo1 IsNot Nothing AndAlso m_boardInfo2 IsNot Nothing Then
                Dim newParam As XmlElement = xmlDoc.CreateElement("Param")
                newParam.SetAttribute("id1", m_boardInfo1.floor.Id.IntegerValue.ToString)
                newParam.SetAttribute("id2", m_boardInfo2.floor.Id.IntegerValue.ToString)
                newParam.SetAttribute("topLen1", txtUnEqualUp.Text)
                newParam.SetAttribute("topLen2", txtBottomEqual.Text)
                newParam.SetAttribute("ang1", txtTopEqualAng.Text)
                newParam.SetAttribute("ang2", txtUnEqualAng.Text)
                newParam.SetAttribute("bottomLen1", txtUnEqualDown.Text)
                newParam.SetAttribute("bottomLen2", txtTopEqualDown.Text)
                xmlEle.AppendChild(newParam)
            End If

        End If

        ' Save sits between DecryptXml and EncryptionXml on the same path; keep that order if the
        ' write changes.
        docConfigLib1.DecryptXml(FileName)
        xmlDoc.Save(FileName)
        docConfigLib1.EncryptionXml(FileName)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The angle boxes use the decimal key filter and the four length boxes use the integer filter.
    ''' </summary>
    Private Sub txtUnEqualAng_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtUnEqualAng.KeyPress
        InputControlDouble(sender, e)
    End Sub

    Private Sub txtUnEqualUp_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtUnEqualUp.KeyPress
        InputControlInteger(sender, e)
    End Sub

    Private Sub txtBottomEqual_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBottomEqual.KeyPress
        InputControlInteger(sender, e)
    End Sub

    Private Sub txtTopEqualAng_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTopEqualAng.KeyPress
        InputControlDouble(sender, e)
    End Sub

    Private Sub txtUnEqualDown_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtUnEqualDown.KeyPress
        InputControlInteger(sender, e)
    End Sub

    Private Sub txtTopEqualDown_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTopEqualDown.KeyPress
        InputControlInteger(sender, e)
    End Sub
    ''' <summary>
    ''' 角度改变
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtUnEqualAng_Leave(sender As Object, e As EventArgs) Handles txtUnEqualAng.Leave
        ' Rejects non-numeric text and angles outside 0 to 174.3 inclusive, restoring the last
        ' accepted angle or "90". An accepted value becomes the fallback for both angle boxes.
        Dim strText As String = "90"
        If sender Is Nothing Then
            Return
        End If
        strText = CType(sender, TextBox).Text
        If IsNumeric(strText) = False Then
            MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
            If Not oldAngel_value = "" Then
                CType(sender, TextBox).Text = oldAngel_value
            Else
                CType(sender, TextBox).Text = "90"
            End If

        Else
            If CDbl(strText) < 0 OrElse CDbl(strText) > 174.3 Then
                MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
                If Not oldAngel_value = "" Then
                    CType(sender, TextBox).Text = oldAngel_value
                Else
                    CType(sender, TextBox).Text = "90"
                End If

            Else
                CType(sender, TextBox).Text = strText
                oldAngel_value = CType(sender, TextBox).Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' 上高度改变
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtUnEqualUp_leave(sender As Object, e As EventArgs) Handles txtUnEqualUp.Leave
        ' Rejects non-numeric or negative text, restoring oldUp or "300". Zero is accepted.
        Dim strText As String = "300"
        If sender Is Nothing Then
            Return
        End If
        strText = CType(sender, TextBox).Text
        If IsNumeric(strText) = False Then
            MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
            If Not oldUp = "" Then
                CType(sender, TextBox).Text = oldUp
            Else
                CType(sender, TextBox).Text = "300"
            End If
        Else
            If CDbl(strText) < 0 Then
                MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
                If Not oldUp = "" Then
                    CType(sender, TextBox).Text = oldUp
                Else
                    CType(sender, TextBox).Text = "300"
                End If
            Else
                CType(sender, TextBox).Text = strText
                oldUp = CType(sender, TextBox).Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' 下高度改变
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtBottomEqual_Leave(sender As Object, e As EventArgs) Handles txtBottomEqual.Leave
        ' Same rule as the upper-length box, but with its own fallback oldBt.
        Dim strText As String = "300"
        If sender Is Nothing Then
            Return
        End If
        strText = CType(sender, TextBox).Text
        If IsNumeric(strText) = False Then
            MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
            If Not oldBt = "" Then
                CType(sender, TextBox).Text = oldBt
            Else
                CType(sender, TextBox).Text = "300"
            End If
        Else
            If CDbl(strText) < 0 Then
                MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
                If Not oldBt = "" Then
                    CType(sender, TextBox).Text = oldBt
                Else
                    CType(sender, TextBox).Text = "300"
                End If
            Else
                CType(sender, TextBox).Text = strText
                oldBt = CType(sender, TextBox).Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' 下边距值改变后的实践
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtUnEqualDown_Leave(sender As Object, e As EventArgs) Handles txtUnEqualDown.Leave
        ' Same rule, with fallback oldDw.
        Dim strText As String = "300"
        If sender Is Nothing Then
            Return
        End If
        strText = CType(sender, TextBox).Text
        If IsNumeric(strText) = False Then
            MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
            If Not oldDw = "" Then
                CType(sender, TextBox).Text = oldDw
            Else
                CType(sender, TextBox).Text = "300"
            End If

        Else
            If CDbl(strText) < 0 Then
                MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
                If Not oldDw = "" Then
                    CType(sender, TextBox).Text = oldDw
                Else
                    CType(sender, TextBox).Text = "300"
                End If

            Else
                CType(sender, TextBox).Text = strText
                oldDw = CType(sender, TextBox).Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule, with fallback oldTp.
    ''' </summary>
    Private Sub txtTopEqualDown_Leave(sender As Object, e As EventArgs) Handles txtTopEqualDown.Leave
        Dim strText As String = "300"
        If sender Is Nothing Then
            Return
        End If
        strText = CType(sender, TextBox).Text
        If IsNumeric(strText) = False Then
            MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
            If Not oldTp = "" Then
                CType(sender, TextBox).Text = oldTp
            Else
                CType(sender, TextBox).Text = "300"
            End If

        Else
            If CDbl(strText) < 0 Then
                MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
                If Not oldTp = "" Then
                    CType(sender, TextBox).Text = oldTp
                Else
                    CType(sender, TextBox).Text = "300"
                End If

            Else
                CType(sender, TextBox).Text = strText
                oldTp = CType(sender, TextBox).Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same 0 to 174.3 range as the other angle box. Because both share oldAngel_value, a value
    ''' accepted in one box is what the other falls back to.
    ''' </summary>
    Private Sub txtTopEqualAng_Leave(sender As Object, e As EventArgs) Handles txtTopEqualAng.Leave
        Dim strText As String = "90"
        If sender Is Nothing Then
            Return
        End If
        strText = CType(sender, TextBox).Text
        If IsNumeric(strText) = False Then
            MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
            If Not oldAngel_value = "" Then
                CType(sender, TextBox).Text = oldAngel_value
            Else
                CType(sender, TextBox).Text = "90"
            End If
        Else
            If CDbl(strText) < 0 OrElse CDbl(strText) > 174.3 Then
                MsgBox("请重新输入", MsgBoxStyle.Information, "提示")
                If Not oldAngel_value = "" Then
                    CType(sender, TextBox).Text = oldAngel_value
                Else
                    CType(sender, TextBox).Text = "90"
                End If

            Else
                CType(sender, TextBox).Text = strText
                oldAngel_value = CType(sender, TextBox).Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blocks every key except digits and Backspace. A leading '0' is refused only while the box is
    ''' empty, since the check looks at the whole text and not at the caret.
    ''' </summary>
    Private Sub InputControlInteger(sender As Object, ByRef e As KeyPressEventArgs)
        Dim str = String.Empty
        If sender IsNot Nothing Then
            str = CType(sender, TextBox).Text
        End If

        If (e.KeyChar <> Microsoft.VisualBasic.ChrW(CInt(Keys.Back))) AndAlso Not IsNumeric(e.KeyChar) Then
            e.Handled = True
        Else
            If str.Length = 0 Then
                If e.KeyChar = "0"c Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Digits, Backspace, '.' and the backtick pass the filter. While the box is empty, '0' and '.'
    ''' are refused.
    ''' </summary>
    Private Sub InputControlDouble(sender As Object, ByRef e As KeyPressEventArgs)
        Dim str = String.Empty
        If sender IsNot Nothing Then
            str = CType(sender, TextBox).Text
        End If

        If (e.KeyChar <> Microsoft.VisualBasic.ChrW(CInt(Keys.Back))) AndAlso (Not IsNumeric(e.KeyChar) AndAlso (e.KeyChar <> "."C) AndAlso e.KeyChar <> "`"c) Then
            e.Handled = True
        Else
            If str.Length = 0 Then
                If e.KeyChar = "0"c OrElse e.KeyChar = "."C Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    Public Sub ShowFloorConnectionMessage()
        ' TitleAutoPrefix False keeps the title exactly as given. The single Yes button's result
        ' is not used.
        Dim td As New TaskDialog("提示")
        td.MainInstruction = "请退出单构件查量状态，再进行筏板连接..."
        td.CommonButtons = TaskDialogCommonButtons.Yes
        td.TitleAutoPrefix = False
        Dim result As TaskDialogResult = td.Show

    End Sub
    ''' <summary>
    ''' 获取与elem相交的所有类型的构件，并且不包含自己
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <param name="category"></param>
    Public Shared Function GetIntersectElementWithoutExpend(doc As Document, elem As Element, category As BuiltInCategory) As List(Of Element)
        ' A model element has no owner view, so viewElem is Nothing here and get_BoundingBox gives
        ' the model-space box. A missing box returns Nothing, and callers must check for that.
        Dim viewElem As Autodesk.Revit.DB.View = doc.GetElement(elem.OwnerViewId)

        Dim boundingBox As BoundingBoxXYZ = elem.get_BoundingBox(viewElem)
        If boundingBox Is Nothing Then
            Return Nothing
        End If

        Dim pMin = boundingBox.Min
        Dim pMax = boundingBox.Max
        Dim outLine As New Outline(pMin, pMax)
        ' The filter tests only boxes against boxes, so the result may include edges that do not
        ' touch the floor's real geometry.
        Dim filter As New BoundingBoxIntersectsFilter(outLine)

        Dim collector As New FilteredElementCollector(doc)
        Dim ids As New List(Of ElementId)()
        ids.Add(elem.Id)
        ' The element itself is excluded, so a query in its own category does not return it.
        collector.Excluding(ids)

        Dim lst As IList(Of Element) = collector.OfCategory(category).WherePasses(filter).ToElements()

        Return CType(lst, List(Of Element))
    End Function

    ''' <summary>
    ''' 获取board的XS
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetBoardXS(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element) As Double
        ' Returns 1/cos of the bottom face's tilt from horizontal, or 1 for other element types
        ' and non-planar faces. Example: a flat floor's bottom normal points down at 180°, folds
        ' to 0° and gives 1; a 30° tilt gives 1.1547.
        Dim geoFace As Face = Nothing
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof OrElse TypeOf elem Is ExtrusionRoof Then
            geoFace = GeometryGraphy.GetHostObjectBottomFace(elem)
        End If
        If geoFace Is Nothing OrElse Not TypeOf geoFace Is PlanarFace Then
            Return 1
        End If
        ' The normal is taken at UV (0.5, 0.5), which is enough because a planar face has the same
        ' normal everywhere.
        Dim faceNormal As XYZ = geoFace.ComputeNormal(New UV(0.5, 0.5))
        Dim xsDegree As Double = -1
        xsDegree = faceNormal.AngleTo(XYZ.BasisZ) * 180 / Math.PI
        If xsDegree > 90 Then
            xsDegree = 180 - xsDegree
        End If
        If Not xsDegree = -1 Then
            Return 1 / Math.Cos(xsDegree * Math.PI / 180)
        Else
            Return 1
        End If
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Reselects with ischeck False, keeping the current m_funName instead of inferring it from
        ' the picks.
        ReSel2(False)
    End Sub

    Private Sub pboxImage_Click(sender As Object, e As EventArgs) Handles pboxImage.Click

    End Sub

    Private Sub SlabEdgeForm_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' This runs on every close, including Cancel and the closes inside ReSel and JudgeType.
        FuncIxreVik.PubModule.m_Handler.RestoreData()
    End Sub
End Class
