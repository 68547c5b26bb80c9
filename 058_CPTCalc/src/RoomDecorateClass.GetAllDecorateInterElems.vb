' Sorts the elements found in a decoration element's box into the class's shared collections,
' which later steps of the room decoration calculation read. GetAllDecorateInterElems appends to
' fields such as colWall, colPole and colAllGirder and never clears them, so any reset has to
' happen before it runs. Openings and rooms are routed by type, and every other element by its
' exact component class name. One element can land in several collections at once. The nested
' classes only hold per-item values for girder, LDMQJ and 明窗底 calculations.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentLib
Imports DevExpress.XtraEditors
Imports Autodesk.Revit.UI.Events
Imports RevitGeometryLib
Imports ElevationLib
Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Elements whose name matches no Case are ignored, so adding a new decoration type means
    ''' adding a Case here.
    ''' </summary>
    Private Sub GetAllDecorateInterElems(doc As Document, decorate As Element)
        MemoryProperDataClass.GetComponentClassName(decorate, doc, "name")
        Dim colAllElems = Intersect.GetAllIntersectElemInBox(doc, decorate, False, False, False)
        ' A Nothing result leaves every collection as it was.
        If colAllElems Is Nothing Then Exit Sub
        For Each ent In colAllElems
            ' Ids are compared because the box search can return the decoration element itself.
            If ent.Id.IntegerValue = decorate.Id.IntegerValue Then Continue For
            ' Openings share colMCD with elements named 明窗底. Continue For skips the name lookup
            ' for them.
            If TypeOf ent Is Opening Then
                colMCD.Add(ent)
                Continue For
            ElseIf TypeOf ent Is Architecture.Room Then
                colRoom.Add(ent)
                Continue For
            End If
            ' The name is read through each element's own Document, not the doc argument.
            Dim name As String = MemoryProperDataClass.GetComponentClassName(ent, ent.Document, "name")
            ' Matching is exact string equality, so any change in spacing or brackets in a stored
            ' name drops that element from every collection.
            Select Case name
                '首先装修类型属于极柱或门垛
                Case "极柱"
                    ' Every pole kind also goes into colPole, so colPole holds the union of
                    ' colKPole, colGPole and colQPole.
                    colKPole.Add(ent)
                    colPole.Add(ent)
                Case "墙体09(高度600以下保温砂浆底刮腻子喷涂料)"
                    colGPole.Add(ent)
                    colPole.Add(ent)
                Case "顶投板(一)"
                    colQPole.Add(ent)
                    colPole.Add(ent)
                Case "管道井(墙23保温砂浆底粘贴墙砖)"
                    colLDMJSJ.Add(ent)
                ' Both names feed the same three lists; only the 墙3 group below differs, using
                ' colTwall instead of colQwall.
                Case "墙2", "墙6(高度600以下无保温砂浆底贴墙砖)"
                    colWall.Add(ent)
                    colWallLB.Add(ent)
                    colQwall.Add(ent)
                Case "墙3", "墙11(高度600以下无保温砂浆底贴墙砖)"
                    colWall.Add(ent)
                    colWallLB.Add(ent)
                    colTwall.Add(ent)
                Case "趟门套"
                    colWallLB.Add(ent)
                    colJBQ.Add(ent)
                Case "窗台板"
                    colWallLB.Add(ent)
                Case "明窗底"
                    colMCD.Add(ent)
                Case "地台"
                    colBayWindow.Add(ent)
                Case "结合线", "封檐板"
                    colLineDecorate.Add(ent)
                Case "踢脚线07黑色实木踢脚铆固"
                    colTJX.Add(ent)
                    colLineDecorate.Add(ent)
                Case "墙裙15榉木模压门套线铆固(扣掉踢脚线高度)"
                    colQQ.Add(ent)
                    colLineDecorate.Add(ent)
                Case "柜体"
                    colKTB.Add(ent)
                Case "窗帘"
                    colCT.Add(ent)
                Case "扶手(横向)", "扶手(纵向)"
                    colFloor.Add(ent)
                Case "横梁下9(保温砂浆底粘贴面砖)", "横梁下11壁纸(保温砂浆底贴裱纸面石膏板)"
                    ' An element with no category passes this test. An element is rejected only
                    ' when its category id is one of the two listed.
                    If Not (Not ent.Category Is Nothing AndAlso ent.Category.Id.IntegerValue = -2000151) AndAlso
                       Not (Not ent.Category Is Nothing AndAlso ent.Category.Id.IntegerValue = -2000123) Then
                        colGirder.Add(ent)
                        colAllGirder.Add(ent)
                    End If
                ' The horizontal variant reaches colAllGirder but never colGirder, so colGirder is
                ' a subset of colAllGirder.
                Case "横梁下11壁纸(保温砂浆底贴裱纸面石膏板)横向"
                    If Not (Not ent.Category Is Nothing AndAlso ent.Category.Id.IntegerValue = -2000151) AndAlso
                       Not (Not ent.Category Is Nothing AndAlso ent.Category.Id.IntegerValue = -2000123) Then
                        colAllGirder.Add(ent)
                    End If
                Case "窗门套"
                    colWMQJ.Add(ent)
                Case "石材窗台板"
                    colSBJC.Add(ent)
                Case "天棚附件"
                    colFL.Add(ent)
                Case "排烟沟"
                    colTrench.Add(ent)
                Case "吊顶8(保温砂浆底刮腻子喷涂料)铁皮"
                    colTp.Add(ent)
                Case "吊顶7(碳化竹板)"
                    colLDMQJ.Add(ent)
                Case "台阶踏步"
                    colStep.Add(ent)
                Case "扶手"
                    ' Only Stairs instances are kept; any other element with this name is skipped.
                    Dim stair = TryCast(ent, Architecture.Stairs)
                    If stair Is Nothing Then Continue For
                    colStair.Add(stair)
                Case "挂落"
                    colWallLB.Add(ent)
                    colLB.Add(ent)
                Case "隔栏"
                    colGL.Add(ent)
                Case "雨篷(保温砂浆底刮腻子喷涂料)铁皮"
                    colYD.Add(ent)
                Case "窗沿石"
                    colYX.Add(ent)
                Case "透明亭钢结构"
                    colTYTG.Add(ent)
                Case "坡道"
                    colRampway.Add(ent)
                Case "雨蓬(保温砂浆底刮腻子喷涂料)铁皮"
                    ' Only Floor elements with this name are collected.
                    Dim floorElem = TryCast(ent, Floor)
                    If floorElem Is Nothing Then Continue For
                    colYP.Add(ent)
                ' Either curtain-wall name on its own goes into colZM.
                Case "幕墙(12保温砂浆底刮腻子喷涂料)", "幕墙(13无保温砂浆底刮腻子喷涂料)"
                    colZM.Add(ent)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Holds the lengths, heights, areas and formula text worked out for one girder covering.
    ''' </summary>
    Private Class griderParam1
        Public len As Double
        Public poleLen As Double
        Public bigger As Double
        Public relater As Double
        Public height As Double '梁下净高
        Public DArea As Double
        Public griderxs As Double
        Public boardPly As Double '贴板的厚度
        Public name As String
        Public crossArea As Double
        Public strFormula As String
        Public griderCalcObj As CadLib.GraphicsBlock
        Public id As Integer '实例对象ID
        ''' <summary>
        ''' With several materials, the thicknesses are summed here. For example, boards of 20 and
        ''' 10 give Ply = 30.
        ''' </summary>
        Public Ply As Double '多重材料时，厚度累加（横梁下面增加吊顶情况）
        Public ruleRelater As Double '多重材料时的规则
        ''' <summary>
        ''' The four areas are kept apart because, per the comment, multi-material coverings leave
        ''' out the bottom face.
        ''' </summary>
        Public bottomArea As Double, poleArea As Double, BottompoleArea As Double, girderArea As Double '包覆的底面、上下左右侧面、梁底面积(目前多重材料不含底面)
        Public upHeight As Double, downHeight As Double
    End Class
    '''LDMQJ参数
    Private Class LDMQJParam
        '485宽，35板厚
        Public height As Double 'LDMQJ高
        Public len As Double  'LDMQJ长
        Public mcdLen As Double, mcdArea As Double '明窗底长，高
        Public mcdSideFormula As String, mcdSideArea As Double '明窗底侧面公式，面积
        Public columnSideLen As Double
        ''' <summary>
        ''' These keep element ids so that 3D width checks can refer back to the poles and 明窗底
        ''' involved.
        ''' </summary>
        Public colPole3DCheckId As Collection
        Public colMCD3DCheckId As Collection '用于计算3d宽度引用
        Public elem As Element
    End Class
    ''' <summary>
    ''' Holds size data for one 明窗底, keyed by element Id, with isWindowOrDoor kept as text.
    ''' </summary>
    Private Class MCDInfo
        Public ctdownHeight As Double, width As Double, height As Double, isWindowOrDoor As String
        Public Id As Integer
    End Class
End Class
