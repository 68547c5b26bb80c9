' Gathers drawing objects and Revit supports, then runs beam recognition on them. The overridden
' Analyse callbacks sort incoming blocks into three lists: text and lines from one callback, and
' lines from another. SetCol supplies the thresholds, class name, naming dictionary and failure
' list. ComGirder then collects support elements on the active view's level and passes everything
' to RebarChange.ComGirderChangeClass. It also logs the label collections that the change object
' exposes as name errors. SetCol must run before ComGirder, since its values drive both support
' selection and recognition.
Imports AnalogButton
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports Graphics2DLib
Imports GraphicsMathLib
Imports Newtonsoft.Json
Imports ProjectXmlAndImge
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports SqlDB
Imports System.Windows.Forms
Imports Autodesk.Revit.UI.Selection

Public Class ComGirderClass
    Inherits CADChangeBase
    ''' <summary>
    ''' Text blocks from AnalyseZF, stored after Replaced has been applied to them; passed to
    ''' GirderRebarDataClass together with the two line lists below.
    ''' </summary>
    Private bzTextList As List(Of TextObjectBlock) = New List(Of TextObjectBlock)
    ''' <summary>
    ''' Polylines and arcs that arrive through AnalyseZF; any other non-text block is dropped there.
    ''' </summary>
    Private bzLineList As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
    ''' <summary>
    ''' Polylines and arcs that arrive through AnalyseZL.
    ''' </summary>
    Private graphyObjList As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
    ''' <summary>
    ''' The value "基础梁" widens the set of element classes that GetPoleInsData treats as supports.
    ''' </summary>
    Private cptclass_name As String '处理类型
    Private nameKeyDic As Dictionary(Of String, String()) = New Dictionary(Of String, String())
    Private connectSize As Double '连接默认阈值
    Private minWidth As Double '连接默认阈值
    Private maxWidth As Double '连接默认阈值
    Private IsChangeNoName As Boolean
    ''' <summary>
    ''' Supplied by the caller and appended to in place; when it is Nothing, AddNonUseData records
    ''' nothing.
    ''' </summary>
    Private mReFailList As List(Of InspectClass)
    Private defaultName As String = ""
    ''' <summary>
    ''' 赋值
    ''' </summary>
    ''' <param name="size"></param>
    ''' <param name="minWidth"></param>
    ''' <param name="maxWidth"></param>
    Public Sub SetCol(size As Double, minWidth As Double, maxWidth As Double,
                      IsChangeNoName As Boolean,
                      nameKeyDic As Dictionary(Of String, String()), name As String,
                      mReFailList As List(Of InspectClass), Optional pdefaultName As String = "")
        ' The dictionary and failure list are stored as references, so later changes by the caller
        ' or by this class are shared.
        connectSize = size
        Me.minWidth = minWidth
        Me.maxWidth = maxWidth
        Me.IsChangeNoName = IsChangeNoName
        Me.cptclass_name = name
        Me.nameKeyDic = nameKeyDic
        Me.mReFailList = mReFailList

        defaultName = pdefaultName
    End Sub
    ''' <summary>
    ''' 梁识别++改进
    ''' </summary>
    ''' <returns></returns>
    Public Function ComGirder() As RebarChange.ComGirderChangeClass.GirderRecognitionDataClass '直梁改进
        ' Supports are gathered first because GirderRebarDataClass needs them at construction.
        Dim supportList As List(Of RebarChange.SupportClass) = GetPoleInsData()
        Dim girderChangeObj As RebarChange.ComGirderChangeClass = New RebarChange.ComGirderChangeClass()
        Dim grderData As RebarChange.GirderRebarDataClass =
            New RebarChange.GirderRebarDataClass(bzTextList, bzLineList, graphyObjList,
                                                 supportList, nameKeyDic)
        ' Init must come before ComGirder on the change object, which relies on these thresholds
        ' and names.
        girderChangeObj.Init(grderData, minWidth, maxWidth, connectSize, IsChangeNoName, cptclass_name, defaultName)
        Dim DataList As RebarChange.ComGirderChangeClass.GirderRecognitionDataClass = girderChangeObj.ComGirder
        ' After recognition, the label, name and two col collections are each turned into NameErr
        ' entries.
        AddNonUseData(girderChangeObj.lbztextList)
        '名称
        AddNonUseData(girderChangeObj.LbzNameList)
        AddNonUseData(girderChangeObj.bncol)
        AddNonUseData(girderChangeObj.onlynamebncol)
        ' Labels attached to every girder in m_GirderDataList are also logged, one NameErr entry
        ' per lbz.
        For Each obj In girderChangeObj.m_GirderDataList
            Dim _lbzList As List(Of ComponentLib.Lbz) = New List(Of ComponentLib.Lbz)
            _lbzList.AddRange(obj.GirderList.Select(Function(x) x.lbz).ToList)
            AddNonUseData(_lbzList)
        Next
        Return DataList
    End Function
    ''' <summary>
    ''' 获取柱子插入点集合
    ''' </summary>
    ''' <returns>返回支座对象集合</returns>
    Private Function GetPoleInsData() As List(Of RebarChange.SupportClass)
        Dim result As New List(Of RebarChange.SupportClass) '识别集合
        Dim classList() As String = Nothing
        ' Example: "基础梁" yields six classes, including isolated foundations and column piers; any
        ' other name yields the first four only.
        If cptclass_name = "基础梁" Then
            ' ReDim Preserve on a Nothing array simply creates it; an upper bound of 5 gives six
            ' slots.
            ReDim Preserve classList(5)
            classList(0) = "墙柱"
            classList(1) = "框架柱"
            classList(2) = "砼内墙"
            classList(3) = "砼外墙"
            classList(4) = "独立基础(桩承台)"
            classList(5) = "柱墩"
        Else
            ReDim Preserve classList(3)
            classList(0) = "墙柱"
            classList(1) = "框架柱"
            classList(2) = "砼内墙"
            classList(3) = "砼外墙"

        End If
        ' Elements are searched per class only within the floor level derived from the active
        ' view's level.
        Dim flevel As Level = RevitCPUClass.GetFloorLevel(PubModule.m_doc, PubModule.m_doc.ActiveView.GenLevel)
        For Each className In classList
            Dim idlist As List(Of ElementId) = GetRevitElementClass.GetLevelBoxElementIdByClassName(PubModule.m_doc, className, flevel)
            For Each fsId In idlist
                Dim el As Element = PubModule.m_doc.GetElement(fsId)
                Dim revitGrap As GraphicsBlock = Nothing '获取Element几何对象
                Dim lineGrap As GraphicsBlock = Nothing '获取Element几何对象
                ' FamilyInstance geometry comes back through the ByRef argument and wall geometry
                ' through the return value; any other element type leaves lineGrap Nothing and is
                ' skipped.
                If TypeOf el Is FamilyInstance Then
                    Graphics2D.GetGraphy(PubModule.m_doc, PubModule.m_app, el, lineGrap)
                ElseIf TypeOf el Is Wall Then
                    lineGrap = Graphics2D.GetGraphy(PubModule.m_doc, PubModule.m_app, el)
                End If
                If lineGrap Is Nothing Then
                    Continue For
                End If
                revitGrap = lineGrap
                Dim mbr As MBRDoubleVar = lineGrap.DblMbr
                ' The support's reference point is taken from the bounding rectangle of its
                ' geometry.
                Dim tmpPt As PointDouble = ComponentMath.GetOriginPtByMbr(mbr)
                Dim firstSupport As New RebarChange.SupportClass()
                ' TypeID is 0 for foundations and piers, 1 for wall columns and frame columns, and
                ' 2 for concrete walls. Walls also carry a center line when their location curve
                ' converts to geometry.
                If className = "独立基础(桩承台)" OrElse className = "柱墩" Then
                    firstSupport.TypeID = 0
                ElseIf className = "墙柱" OrElse className = "框架柱" Then
                    firstSupport.TypeID = 1
                Else
                    '墙的中心线
                    Dim lc As Curve = GeometryGraphy.GetLocationCurve(el)
                    Dim centerLineGrap As GraphicsBlock = CADConvertClass.GetGraphyByElem(lc)
                    If Not centerLineGrap Is Nothing Then
                        firstSupport.CenterLine = centerLineGrap
                    End If
                    firstSupport.TypeID = 2
                End If
                firstSupport.name = el.Name
                firstSupport.SupportGrap = revitGrap
                firstSupport.pt = tmpPt
                ' IntegerValue gives the element id as a plain integer for SupportID.
                firstSupport.SupportID = fsId.IntegerValue
                result.Add(firstSupport)
            Next
        Next
        Return result
    End Function
    Private Sub AddNonUseData(LbzNameCol As List(Of ComponentLib.Lbz))
        If mReFailList Is Nothing Then Exit Sub
        For Each tmpNameT In LbzNameCol
            Dim tmp As New InspectClass()
            tmp.ErrList.Add(IssueEnum.NameErr)
            ' The issue points at the label's drawing text so it can be located later.
            tmp.TextObj = tmpNameT.comtext.textObj
            mReFailList.Add(tmp)
        Next
    End Sub
    Protected Overrides Sub Changle()
    End Sub
    ''' <summary>
    ''' Text blocks are run through Replaced and stored in bzTextList. Among non-text blocks, only
    ''' polylines and arcs are kept, in bzLineList.
    ''' </summary>
    Protected Overrides Sub AnalyseZF(ByVal obj As Object)
        If TryCast(obj, TextObjectBlock) Is Nothing Then
            If TypeOf (obj) Is PolyLineBlock OrElse TypeOf (obj) Is ArcBlock Then
                bzLineList.Add(obj)
            End If
            Exit Sub
        End If
        If TypeOf (obj) Is TextObjectBlock Then
            Replaced(CType(obj, TextObjectBlock))
            Dim textobj As TextObjectBlock = obj
            bzTextList.Add(textobj)
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Any block other than a polyline or arc is ignored here.
    ''' </summary>
    Protected Overrides Sub AnalyseZL(ByVal obj As Object)
        If TypeOf (obj) Is PolyLineBlock OrElse TypeOf (obj) Is ArcBlock Then
            graphyObjList.Add(obj)
        End If
    End Sub
    Protected Overrides Sub AnalyseGJ(ByVal obj As Object)
    End Sub
    ''' <summary>
    ''' The pick point is not used; the override always returns 0.
    ''' </summary>
    Protected Overrides Function PickPointChange(ByVal pickPoint As Autodesk.Revit.DB.XYZ) As Integer
        Return 0
    End Function
End Class
