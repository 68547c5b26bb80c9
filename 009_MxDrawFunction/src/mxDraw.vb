' Holds the state of a section-editing tool for one calculated component: the element built from a
' CalBase, the section views loaded from or saved through CxToolDBClass, the range views, and the
' active view, and it announces changes through CutViewChanged. InitAllData sets pSymbol and
' Views, and the Create methods read both. InitCxToolElement fills the element's outline and
' bounding box, and InitCutView then builds each view's 2D lines by cutting the solid with a plane
' chosen from the view type. Show and ShowTest create two display objects linked back to this
' document before the form is opened. Small event-argument classes and a help command follow.
Imports RaldaZa.MxBase
Imports CadLib
Imports CxGeometryLib
Imports CXSolidClass
Imports DataStructureLib
Imports GraphicsMathLib
Imports RebarEngine
Imports RebarEngine.CxTool
Imports System.Windows.Forms
Public Class CxToolDocument

    ''' <summary>
    ''' 主界面窗体
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MainForm As IMainForm
    ''' <summary>
    ''' 是否初始化加载
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsLoading As Boolean

    ''' <summary>
    ''' 剖面编辑对话框的对象
    ''' </summary>
    Public pSymbol As CxToolElement
    ''' <summary>
    ''' CAD显示对象
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CadObj As CxToolCadObj
    ''' <summary>
    ''' CAD显示对象
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CadObj_TopView As CxToolCadObj
    ''' <summary>
    ''' 当前所选择的剖视图
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ActivityView As UICutView
        Get
            Return _ActivityView
        End Get
    End Property
    ''' <summary>
    ''' 设置当前活动的剖面
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub SetActivityCutView(ByVal value As CxView, Optional style As EChangedType = EChangedType.None)
        ' A Nothing value clears the active view and raises CutViewChanged with OperationType Null
        ' and no ViewName, so listeners can clear what they show.
        If value Is Nothing Then
            _ActivityView = Nothing
            Dim e As New CutViewChangedEnvent
            e.OperationType = EChangedType.Null
            RaiseCutViewChanged(Me, e)
            Return
        End If

        ' Views are matched by name, not by reference. If the active view already has this name,
        ' nothing is rebuilt and no event is raised, even when style differs or the CxView object
        ' is a different one.
        If _ActivityView IsNot Nothing Then
            If _ActivityView.ViewName = value.Name Then Return
        End If

        ' A fresh UICutView wraps the value on every name change, and the event carries the
        ' caller's style (None by default) together with the new name.
        _ActivityView = New UICutView(value)
        Dim en As New CutViewChangedEnvent
        en.OperationType = style
        en.ViewName = value.Name
        RaiseCutViewChanged(Me, en)

    End Sub

    ''' <summary>
    ''' 所有剖面
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Views As CxViewArray
        Get
            Return _Views
        End Get
    End Property
    ''' <summary>
    ''' 视图范围拾取的视图
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RangeViews As CxViewArray
        Get
            Return _RangeViews
        End Get
    End Property

    ''' <summary>
    ''' 窗体显示
    ''' </summary>
    ''' <param name="owner"></param>
    ''' <remarks></remarks>
    Public Sub Show(ByVal owner As System.Windows.Forms.IWin32Window)

        ' Both display objects are created and pointed back at this document through m_Tdoc before
        ' toolForm.Init(Me), so the form receives a document whose display objects are already
        ' set.
        CadObj = New CxToolCadObj
        CadObj.Name = "剖面编辑"
        CadObj_TopView = New CxToolCadObj
        CadObj_TopView.Name = "视图剖切"
        CadObj.m_Tdoc = Me
        CadObj_TopView.m_Tdoc = Me

#Disable Warning BC42016 ' 从类型“Boolean”到类型“DevExpress.XtraEditors.NzDefaultValue”的隐式转换
        Dim toolForm As New CustomToolMainForm
#Enable Warning BC42016 ' 从类型“Boolean”到类型“DevExpress.XtraEditors.NzDefaultValue”的隐式转换
        toolForm.Init(Me)
        toolForm.Show(owner)
        ' IsShow is set on the form class itself. Because Show is modeless, this runs while the
        ' form is still open.
        CustomToolMainForm.IsShow = True
    End Sub
    ''' <summary>
    ''' 创建测试对话框
    ''' </summary>
    Public Sub ShowTest(ByVal owner As System.Windows.Forms.IWin32Window)
        ' Unlike Show, the display objects get no names, IsLoading is set to True and top-view
        ' bounding events are switched off, and the form opens modally, so this call blocks until
        ' it closes.
        Me.CadObj = New CxToolCadObj
        Me.CadObj_TopView = New CxToolCadObj
        CadObj.m_Tdoc = Me
        CadObj_TopView.m_Tdoc = Me

        IsLoading = True
        CadObj_TopView.IsBoundingsEvent = False

        Dim xx As New CustomToolMainForm
        xx.Init(Me)
        xx.ShowDialog(owner)

    End Sub
    ''' <summary>
    ''' 计算所有数据
    ''' </summary>
    Public Function InitAllData(ByVal pBase As Calculate.CalBase) As Boolean
        ' pSymbol is replaced before initialization. If initialization returns False, Views and
        ' RangeViews keep their old contents, but pSymbol already refers to the new element. The
        ' base InitCxToolElement always returns True; only an override can fail.
        pSymbol = New CxToolElement(pBase)

        If Not InitCxToolElement(pSymbol) Then Return False

        ' Every stored view for pBase.Id is loaded, and a view is kept only when InitCutView
        ' succeeds. A view whose cut produces no solid leaves the in-memory list but stays in the
        ' database.
        Dim ls As List(Of CxView) = CxToolDBClass.LoadDbCxViews(pBase.Id)

        Dim xs As New CxViewArray(pBase.Id)
        For Each vw As CxView In ls
            If Not InitCutView(pSymbol, vw) Then
            Else
                xs.Add(vw)
            End If
        Next
        ' Both arrays are replaced rather than merged, and RangeViews always starts empty here.
        _Views = xs
        _RangeViews = New CxViewArray(pBase.Id)
        Return True
    End Function
    ''' <summary>
    ''' 创建剖切面
    ''' </summary>
    ''' <param name="viewName"></param>
    ''' <param name="spt"></param>
    ''' <param name="ept"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateCutView(viewName As String, spt As PointDouble, ept As PointDouble) As CutView

        viewName = Views.GetNextViewName(viewName)
        ' The id is taken from the database before the cut is tried. If InitCutView fails, the
        ' view comes back with this id and no lines, but it is neither stored nor added to Views,
        ' so the returned object alone does not show whether creation succeeded.
        Dim newId As Integer = CxToolDBClass.Get_CxTool_PX_NextID

        Dim newVw As New CutView
        newVw.Id = newId
        newVw.Name = viewName
        newVw.Pt1 = spt
        newVw.Pt2 = ept
        If Not InitCutView(Me.pSymbol, newVw) Then Return newVw
        ' The last argument is the stored type code. Cut views use 0, plane views 1 and assist
        ' views 3.
        CxToolDBClass.Add_CxTool_PX(newId, pSymbol.CBase.Id, spt.X, spt.Y, ept.X, ept.Y, viewName, 0)
        Views.Add(newVw)
        Return newVw
    End Function
    ''' <summary>
    ''' 创建辅助剖切面
    ''' </summary>
    ''' <param name="viewName"></param>
    ''' <param name="spt"></param>
    ''' <param name="ept"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateAssistView(viewName As String, spt As PointDouble, ept As PointDouble) As AssistView
        ' Assist views skip name de-duplication and InitCutView, so their ListLineObjpm is not
        ' filled here, and they are saved with type 3 straight away.
        Dim newId As Integer = CxToolDBClass.Get_CxTool_PX_NextID
        Dim newVw As New AssistView
        newVw.Id = newId
        newVw.Name = viewName
        newVw.Pt1 = spt
        newVw.Pt2 = ept
        CxToolDBClass.Add_CxTool_PX(newId, pSymbol.CBase.Id, spt.X, spt.Y, ept.X, ept.Y, viewName, 3)
        Views.Add(newVw)
        Return newVw
    End Function
    ''' <summary>
    ''' 创建视图范围
    ''' </summary>
    ''' <param name="profileId"></param>
    ''' <param name="rangeName"></param>
    ''' <param name="spt"></param>
    ''' <param name="ept"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateRangeView(profileId As Integer, rangeName As String, spt As PointDouble, ept As PointDouble) As AssistView
        Dim newVw As New AssistView
        newVw.Name = rangeName
        newVw.Pt1 = spt
        newVw.Pt2 = ept
        ' An existing range with this profile id and name is reused. Its rangeId is read from the
        ' first row and no new record is written, while the returned object keeps the points
        ' passed in, not the stored ones.
        Dim ds As DataTable = CxToolDBClass.Get_CxTool_PX_RangeForPXIdAndRangeName(profileId, rangeName)
        If ds IsNot Nothing Then
            newVw.Id = CInt(ds.Rows.Item(0)("rangeId"))
            RangeViews.Add(newVw)
            Return newVw
        End If
        ' Otherwise a new range id is taken and the record is inserted before the view joins
        ' RangeViews.
        Dim newId As Integer = CxToolDBClass.Get_CxTool_PX_Range_NextId
        newVw.Id = newId
        CxToolDBClass.Insert_CxTool_PX_Range(newId, profileId, rangeName, spt.X, spt.Y, ept.X, ept.Y)
        RangeViews.Add(newVw)
        Return newVw
    End Function
    ''' <summary>
    ''' 创建平面图
    ''' </summary>
    ''' <param name="viewName"></param>
    ''' <param name="TopHight"></param>
    ''' <param name="BottomHight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreatePlaneView(viewName As String, TopHight As Double, BottomHight As Double) As PlaneView
        viewName = Views.GetNextViewName(viewName)

        Dim newId As Integer = CxToolDBClass.Get_CxTool_PX_NextID
        Dim newvw As New PlaneView
        newvw.Id = newId
        newvw.Name = viewName
        newvw.TopLevel = TopHight
        newvw.BottonLevel = BottomHight
        ' For a PlaneView the base InitCutView returns True before any cutting, so this check
        ' matters only for overrides.
        If Not InitCutView(Me.pSymbol, newvw) Then Return newvw

        ' Plane views are stored with type 1 and their two levels instead of end points.
        CxToolDBClass.Add_CxTool_PX(newId, pSymbol.CBase.Id, viewName, 1, TopHight, BottomHight)
        Views.Add(newvw)
        Return newvw
    End Function
    ''' <summary>
    ''' 创建控制元件
    ''' </summary>
    Protected Overridable Function InitCxToolElement(ByRef pBase As CxToolElement) As Boolean
        '初始化线信息
        Dim grs As List(Of CadLib.GraphicsBlock) = TransformCx2DAnd3D.CxFaceToGraphicsBlocks(pBase.CBase.CalSolid.UpFace)
        Dim ulist As New List(Of CadLib.UnionBlock)
        For Each gr As CadLib.GraphicsBlock In grs
            ulist.Add(gr)
        Next
        pBase.lineObjfs = ulist
        '初始化包围盒
        pBase.Box = pBase.CBase.CalSolid.Solid.Box
        ' Every item in ulist came from a GraphicsBlock, so the cast back to a GraphicsBlock array
        ' holds.
        pBase.MbrObjGrapghy = RebarFunc.GraphicOperation.GetObjsMbrGraphy(CType(ulist.ToArray, CadLib.GraphicsBlock()))
        Return True
    End Function
    ''' <summary>
    ''' Builds the section plane from the view type, cuts the element's solid with it, and stores
    ''' the flattened cut faces on the view; it returns False when the cut yields no solid.
    ''' </summary>
    Public Overridable Function InitCutView(ByVal pCbase As CxToolElement, ByRef pCxView As CxView) As Boolean
        Dim pPlane As CxPlane = Nothing
        '获取剖面
        If TypeOf pCxView Is PlaneView Then
            Dim pv As PlaneView = pCxView
            pv.Box = pCbase.Box
            ' The plane height is the middle of the two levels: levels 3000 and 0 give 1500. The
            ' branch returns before the plane is used, so a plane view gets the element box and a
            ' copy of the top-face outline.
            Dim hgt As Double = (pv.BottonLevel + pv.TopLevel) / 2
            pPlane = New CxPlane(New CxXYZ(0, 0, hgt), CxXYZ.BasisZ)
            '投射
            Dim ls As New List(Of CadLib.GraphicsBlock)
            For Each obj In pCbase.lineObjfs
                ls.Add(obj)
            Next
            pCxView.ListLineObjpm = ls
            Return True
        ElseIf TypeOf pCxView Is CutView Then
            Dim pv As CutView = pCxView
            ' The three points are both ends at z 0 plus the second end raised to z 1000. Together
            ' they span a vertical plane through the drawn line, and the 1000 only fixes a
            ' direction.
            Dim p1 As New CxXYZ(pv.Pt1.X, pv.Pt1.Y, 0)
            Dim p2 As New CxXYZ(pv.Pt2.X, pv.Pt2.Y, 0)
            Dim p3 As New CxXYZ(pv.Pt2.X, pv.Pt2.Y, 1000)
            Dim pts As New List(Of CxXYZ)
            pts.Add(p1)
            pts.Add(p2)
            pts.Add(p3)
            Dim plane As CxPlanarFace = CxPlanarFace.Create(pts)
            pPlane = plane.Plane
        ElseIf TypeOf pCxView Is AssistView Then
            Dim av As AssistView = pCxView

            Dim p1 As New CxXYZ(av.Pt1.X, av.Pt1.Y, 0)
            Dim p2 As New CxXYZ(av.Pt2.X, av.Pt2.Y, 0)
            Dim p3 As New CxXYZ(av.Pt2.X, av.Pt2.Y, 1000)
            Dim pts As New List(Of CxXYZ)
            pts.Add(p1)
            pts.Add(p2)
            pts.Add(p3)
            Dim plane As CxPlanarFace = CxPlanarFace.Create(pts)
            pPlane = plane.Plane
        End If
        '视图
        Dim pSolids As New List(Of CxSolid)

        ' Only the first resulting solid is used. When there is none, False is returned and
        ' ListLineObjpm is left untouched.
        pCbase.CBase.CalSolid.Solid.CutByPlane(pPlane, pSolids, Nothing)
        If pSolids.Count = 0 Then Return False
        Dim pSolid As CxSolid = pSolids(0)
        Dim gls As New List(Of CadLib.GraphicsBlock)
        For Each Face As CxFace In pSolid.Faces
            ' Only faces whose normal matches the plane normal are kept. Each one is rotated so
            ' its plane axes become world X and Y, which flattens it into drawing coordinates.
            If Face.ComputeNormal(Nothing).IsSameVector(pPlane.Normal) Then
                Dim pFace As CxPlanarFace = Face
                Dim tfm = CxTransform.RotateCoordinateSystem(pFace.Plane.XAxis, pFace.Plane.YAxis,
                                                               CxXYZ.BasisX, CxXYZ.BasisY)
                Dim surf As CxFace = pFace.CreateTransformed(tfm)

                Dim ls As List(Of CadLib.GraphicsBlock) = TransformCx2DAnd3D.CxFaceToGraphicsBlocks(surf)
                gls.AddRange(ls)
            End If
        Next

        ' Any earlier lines on the view are replaced by these flattened cut outlines.
        pCxView.ListLineObjpm = gls
        Return True
    End Function
    ''' <summary>
    ''' 识别当前的剖切线
    ''' </summary>
    ''' <param name="pCxView"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetRecognizeCutViewLine(ByVal pCxView As CxView) As List(Of PolyLineBlock)
        ' p2 is p0 rotated 90 degrees about p1, so the line from p1 to p2 is perpendicular to the
        ' cut line. Each distinct vertex projection onto it (from GetAllPt) starts a segment laid
        ' along the cut direction with the cut line's length, giving one parallel line per vertex
        ' offset. For any view other than a CutView, the function returns Nothing.
        If TypeOf pCxView Is CutView Then
            Dim pCut As CutView = pCxView

            Dim gls As New List(Of PolyLineBlock)
            Dim p0 As New CxXYZ(pCut.Pt1.X, pCut.Pt1.Y, 0)
            Dim p1 As New CxXYZ(pCut.Pt2.X, pCut.Pt2.Y, 0)
            Dim transform = CxTransform.RotateTranform(-CxXYZ.BasisZ, p1, 90)
            Dim p2 = transform.TransformPt(p0)
            Dim ls As New CxLine(p1, p2)
            Dim Pts As List(Of CxXYZ) = GetAllPt(ls)
            For Each vp As CxXYZ In Pts
                Dim v3 As CxXYZ = vp.GetExtendXyz(p1 - p0, p1.CalcDistance(p0))
                Dim pp1 As CadLib.PointDouble = TransformCx2DAnd3D.CxXYZToPointDouble(v3)
                Dim pp2 As CadLib.PointDouble = TransformCx2DAnd3D.CxXYZToPointDouble(vp)
                GraphicsMathLib.ComponentMath.OrderLine(pp1, pp2)
                Dim pline As PolyLineBlock = LayerObjectClass.ConstructGraphy(pp1, pp2)
                gls.Add(pline)
            Next
            Return gls
        Else

        End If
    End Function
    ''' <summary>
    ''' 根据构建对象创建剖面即控制元件
    ''' </summary>
    ''' <param name="eid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function CreateCxToolElement(eid As Integer) As CxToolElement
        ' pSymbol is replaced by an element for component eid, but Views and RangeViews are not
        ' rebuilt here.
        Dim cBase As Calculate.CalBase = CalDoc.CreateCalBase(eid)
        pSymbol = New CxToolElement(cBase)
        Dim sc As Boolean = Me.InitCxToolElement(pSymbol)

        Return Me.pSymbol
    End Function

    ''' <summary>
    ''' Projects every vertex of every solid face onto the line. A projection within 0.38 of a point
    ''' already kept is dropped, so the first point found stands for its group; each new point is
    ''' compared with all kept ones.
    ''' </summary>
    Private Function GetAllPt(pLine As CxLine) As List(Of CxXYZ)
        Dim pts As New List(Of CxXYZ)
        For Each pFace In pSymbol.CBase.CalSolid.Solid.Faces
            For Each pxyz In pFace.Xyzs
                Dim pp = pLine.GetProjectPt(pxyz)
                Dim isAdd As Boolean = False
                For Each pp2 In pts
                    If pp.IsSameXyz(pp2, 0.38) Then
                        isAdd = True
                        Exit For
                    End If
                Next
                If Not isAdd Then
                    pts.Add(pp)
                End If
            Next

        Next
        Return pts
    End Function
    ''' <summary>
    ''' Changed only through SetActivityCutView.
    ''' </summary>
    Private _ActivityView As UICutView

    ''' <summary>
    ''' Assigned by InitAllData; until then it is Nothing, and the Create methods that add to Views
    ''' depend on it.
    ''' </summary>
    Private _Views As CxViewArray
    Private _RangeViews As CxViewArray


    Public Sub New()

    End Sub
    Public Event CutViewChanged(ByVal sender As Object, ByVal e As CutViewChangedEnvent)
    Public Event PropertyValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEnvent)
    ''' <summary>
    ''' These public raisers let other classes fire the events on this document's behalf, and the
    ''' sender is passed through unchanged.
    ''' </summary>
    Public Sub RaiseCutViewChanged(ByVal sender As Object, ByVal e As CutViewChangedEnvent)
        RaiseEvent CutViewChanged(sender, e)
    End Sub
    Public Sub RaisePropertyValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEnvent)
        RaiseEvent PropertyValueChanged(sender, e)
    End Sub
    ''' <summary>
    ''' 数据库
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ActivityCadObj As MxCadDraw
        Get
            ' Returns the shared active MxCadDraw, not either CxToolCadObj held by this document.
            Return MxCadDraw.ActivityMxDraw
        End Get
    End Property

    ''' <summary>
    ''' Empty here; derived documents supply the behaviour.
    ''' </summary>
    Public Overridable Sub ShowComponent(ByVal pCbase As CxToolElement)

    End Sub

    ''' <summary>
    ''' 计算构件
    ''' </summary>
    ''' <param name="pCbase"></param>
    ''' <param name="onlyArrangeTool">是单个计算？ 布置工具也不执行</param>
    ''' <remarks></remarks>
    Public Overridable Sub ComponentCalc(ByVal pCbase As CxToolElement, ByVal onlyArrangeTool As Boolean)

    End Sub
    ''' <summary>
    ''' Returns the current element's ErrorMsg, or Nothing when no element exists yet.
    ''' </summary>
    Public Function GetErrorMsg() As String
        If pSymbol IsNot Nothing Then
            Return pSymbol.ErrorMsg

        End If
        Return Nothing
    End Function
End Class

Public Class CxToolEvent
End Class

''' <summary>
''' Tells listeners what kind of change happened and to which view. ViewName stays unset when the
''' active view is cleared.
''' </summary>
Public Class CutViewChangedEnvent
    Public Property OperationType As EChangedType
    Public Property ViewName As String
End Class

''' <summary>
''' 更新属性值事件
''' </summary>
Public Class PropertyValueChangedEnvent
    ''' <summary>
    ''' Carries the property item whose value changed.
    ''' </summary>
    Public Property Pro As PropertyItemData
End Class

Public Class CxToolHelp
    Inherits CxTool_Base_Command

    ''' <summary>
    ''' Opens the help PDF under CalDoc.SysPath with the system's associated program. Any failure to
    ''' start it shows an information message instead.
    ''' </summary>
    Protected Overrides Sub CommandRunning(ByVal id As Short, ByVal ParamArray inObjs() As Object)
        Dim pDrawProcess As Process = Nothing
        Try
            pDrawProcess = New Process
            pDrawProcess.StartInfo.FileName = PubModule.CalDoc.SysPath + "PDF\通用工具功能操作说明书.pdf"
            pDrawProcess.StartInfo.CreateNoWindow = True
            pDrawProcess.Start()
        Catch ex As Exception
            MsgBox("显示帮助文档错误！", MsgBoxStyle.Information, "提示")
        Finally
            ' Close and Dispose release only this Process object, so the PDF viewer keeps running.
            pDrawProcess.Close()
            pDrawProcess.Dispose()
        End Try

    End Sub
End Class
