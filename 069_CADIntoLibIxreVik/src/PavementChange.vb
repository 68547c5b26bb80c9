' Turns recognised pavement outlines into Revit floors and shapes them. Each outline gets its own
' floor type and floor, and each failure is added to the caller's mReFailList. The highest parsed
' elevation is then used to widen the active plan view's range. ChangePavement must run before
' SetSlabShapeEditor, which only edits floors whose Ids were recorded in changeElemIds during
' creation.
Imports CADIntoCore
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports CadLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.[Structure]
Imports RebarChange

Public Class PavementChange
    Inherits BaseComponet
    Implements FuncIxreVik.IModelChangeUpdata
    ''' <summary>
    ''' This list is supplied by the caller through InitData and appended to, never replaced.
    ''' Failures therefore accumulate in the caller's collection.
    ''' </summary>
    Private mReFailList As List(Of InspectClass)
    Private lastPavementsCol As List(Of PavementDataClass)
    Private mConponentSucNum As Integer = 0
    ''' <summary>
    ''' Element Ids of floors created by this instance; SetSlabShapeEditor ignores every pavement
    ''' not listed here.
    ''' </summary>
    Private changeElemIds As List(Of Integer) = New List(Of Integer)
    ''' <summary>
    ''' Largest numeric elevation text seen across all pavements, never reset between calls.
    ''' </summary>
    Private MaxHeight As Double = 0
    Private astrictArea As Double = 0
    Public Sub New()
        MyBase.New
    End Sub
    '设置所需的参数
    Public Sub InitData(astrictArea As Double, mReFailList As List(Of InspectClass), lastPavementsCol As List(Of PavementDataClass))
        Me.astrictArea = astrictArea
        Me.mReFailList = mReFailList
        Me.lastPavementsCol = lastPavementsCol
    End Sub
    '获取识别回来的参数，对参数进行处理。把数据转变为revit模型属性
    Public Function ChangePavement() As List(Of Element)

        Dim resultCol As List(Of Element) = DreawPavement()
        Dim m_doc = PubModule.m_doc
        Dim curLev = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim nextfloor = RevitCPUClass.GetNextFloorLevel(m_doc, curLev)
        Dim disHeight As Double
        If curLev Is Nothing OrElse nextfloor Is Nothing Then
            ' With no current or next level, the gap falls back to 2100 mm converted to feet,
            ' about 6.89.
            disHeight = 2100 / 304.8
        Else
            disHeight = nextfloor.Elevation - curLev.Elevation
        End If
        If resultCol.Count > 0 Then
            Dim activeView = m_doc.ActiveView
            Dim viewPaln = TryCast(activeView, ViewPlan)
            Dim Range = viewPaln.GetViewRange
            Dim Top1 = Range.GetOffset(PlanViewPlane.CutPlane)
            ' MaxHeight is scaled by 1000 and then divided by 304.8. For example, 3.0 becomes
            ' 3000/304.8 ≈ 9.84, which is compared with the cut-plane offset.
            Dim bottom1 = MaxHeight * 1000 / 304.8
            If bottom1 > Top1 Then
                If MaxHeight <> 0 Then
                    RevitCPUClass.SetViewPlanAndDepthPlane(4, bottom1, bottom1, 0)
                Else
                    RevitCPUClass.SetViewPlanAndDepthPlane(4, disHeight, 2100 / 304.8, 0)
                End If
            End If
        End If
        Return resultCol
    End Function
    Private Function DreawPavement() As List(Of Element)
        Dim resultCol As List(Of Element) = New List(Of Element)()
        Dim m_doc = PubModule.m_doc
        Dim cuurevel = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If cuurevel Is Nothing OrElse lastPavementsCol Is Nothing Then Return resultCol
        For Each paveMent In lastPavementsCol
            Dim pointHeightDic = paveMent.PointHeightDic
            Dim unionPave = paveMent.Obj
            Try
                Dim issueSlab = New InspectClass()
                ' The limit is scaled by 1,000,000 before comparison, so a limit of 50 rejects any
                ' outline whose CalcArea exceeds 50,000,000.
                If unionPave.CalcArea() > astrictArea * 1000000 Then
                    issueSlab.ErrList.Add(IssueEnum.NonLineErr)
                    issueSlab.NoUseObj = unionPave
                    mReFailList.Add(issueSlab)
                    Continue For
                End If
                Dim floorName = paveMent.FloorName
                Dim poly = paveMent.Ply
                ' The ply text is rounded to an integer and converted from millimetres to feet, so
                ' "120" gives about 0.394. Non-numeric text makes CInt throw, and the Catch then
                ' reports NonLineErr.
                Dim newFloorType = CreateDetailElement.NewFloorType(PubModule.m_doc, CInt(poly) / 304.8, floorName, False)
                If newFloorType Is Nothing Then
                    issueSlab.ErrList.Add(IssueEnum.NonLineErr)
                    issueSlab.NoUseObj = unionPave
                    mReFailList.Add(issueSlab)
                    Continue For
                End If
                RevitCPUClass.SetCptTypeProperty(newFloorType, "现浇板")
                Dim m_curArra = New CurveArray()
                For Each gr As GraphicsBlock In DirectCast(unionPave, UnionBlock).data
                    Dim cv = RevitTransCadGraphy.GetCurveLineOrArc_Obj(gr, 0)
                    m_curArra.Append(cv)
                Next
                ' Only the first closed loop found is used as the floor boundary; any further
                ' loops are dropped.
                Dim m_curArrs = ComponentFunctionLib.GeometryMath.GetCloseCurveArr(m_curArra, True)
                If m_curArrs Is Nothing OrElse m_curArrs.Size = 0 Then
                    issueSlab.ErrList.Add(IssueEnum.NonLineErr)
                    issueSlab.NoUseObj = unionPave
                    mReFailList.Add(issueSlab)
                    Continue For
                End If
                m_curArra = m_curArrs(0)
                Dim newFloor = RevitVersionClass.NewFloor(PubModule.m_doc, m_curArra, newFloorType, cuurevel, False)
                If newFloor Is Nothing Then
                    issueSlab.ErrList.Add(IssueEnum.NonLineErr)
                    issueSlab.NoUseObj = unionPave
                    mReFailList.Add(issueSlab)
                    Continue For
                End If
                RevitCPUClass.SetCptTypeProperty(newFloor, "现浇板")
                Dim IsHas As Boolean = False
                ' A Nothing entry means a spot has no elevation text, and a non-numeric text counts
                ' the same. The floor is still kept, but it is reported with HeightErr against its Id.
                For Each p In pointHeightDic.Values
                    If p Is Nothing Then
                        IsHas = True
                    Else
                        Dim height As Double
                        If Not Double.TryParse(p.TextObj.TextStr, height) Then
                            IsHas = True
                        ElseIf height >= MaxHeight Then
                            MaxHeight = height
                        End If
                    End If
                Next
                If IsHas = True Then
                    issueSlab.InsId = newFloor.Id
                    issueSlab.ErrList.Add(IssueEnum.HeightErr)
                    mReFailList.Add(issueSlab)
                End If
                resultCol.Add(newFloor)
                ' Storing the Id on the pavement record is what lets SetSlabShapeEditor later find
                ' this floor again.
                paveMent.Id = newFloor.Id.IntegerValue
                changeElemIds.Add(newFloor.Id.IntegerValue)
                ' The count includes floors that were also reported with HeightErr.
                mConponentSucNum += 1
            Catch ex As Exception
                ' A new record is built here because issueSlab may already hold partial data.
                Dim issueFxyPave = New InspectClass()
                issueFxyPave.ErrList.Add(IssueEnum.NonLineErr)
                issueFxyPave.NoUseObj = unionPave
                mReFailList.Add(issueFxyPave)
            End Try
        Next
        Return resultCol
    End Function
    Public Sub SetSlabShapeEditor()
        For Each paveMent In lastPavementsCol
            Try
                ' An Id of 0 means no floor was created for this pavement in DreawPavement.
                If paveMent.Id = 0 Then Continue For
                If changeElemIds.Contains(paveMent.Id) = False Then Continue For
                Dim doc = PubModule.m_doc
                Dim slabFloor = DirectCast(doc.GetElement((New ElementId(paveMent.Id))), Floor)
                Dim pointHeightDic = paveMent.PointHeightDic
                Dim sldr As SlabShapeEditor = Nothing
                sldr = slabFloor.SlabShapeEditor
                If sldr Is Nothing Then Continue For
                For Each pair In pointHeightDic
                    Dim cadPt = pair.Key
                    Dim pmodel = pair.Value
                    Dim mdHeight As Double
                    ' Missing or non-numeric elevations are skipped here; they were already
                    ' reported as HeightErr during creation.
                    If pmodel Is Nothing OrElse Not Double.TryParse(pmodel.TextObj.TextStr, mdHeight) Then

                    Else
                        ' The parsed elevation is multiplied by 1000 before conversion, the same
                        ' scaling ChangePavement applies to MaxHeight.
                        Dim revitPt = RevitTransCadGraphy.PointTransXYZ(cadPt, mdHeight * 1000)
                        sldr.DrawPoint(revitPt)
                    End If
                Next
            Catch ex As Exception
                Dim issueShape = New InspectClass()
                ' Any failure while shaping is reported as HeightErr against the floor's Id, and
                ' the loop moves on to the next pavement.
                issueShape.InsId = New ElementId(paveMent.Id)
                issueShape.ErrList.Add(IssueEnum.HeightErr)
                mReFailList.Add(issueShape)
            End Try
        Next
    End Sub
    Public Function GetComponentNum() As Integer
        Return mConponentSucNum
    End Function

    Public Sub ChangeModel(obj As Object) Implements FuncIxreVik.IModelChangeUpdata.ChangeModel

    End Sub
End Class
