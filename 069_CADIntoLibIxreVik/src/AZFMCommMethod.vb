Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.ComponentMath
Imports CadLib
Imports CadLib.CADEnums
Imports Autodesk.Revit.DB
Imports AZFMRevit
Imports RevitGeometryLib
Imports Graphics2DLib

Public Class AZFMCommMethod
#Region "常量"
    Public Shared typeNamelsit As New List(Of String) From {"PVC", "标准", "镀锌钢管"}
    Public Shared typeDuctNamelsit As New List(Of String) From {"CX标准风管"}
    Public Shared typeCableNamelsit As New List(Of String) From {"CX标准电缆桥架"}
    Public Shared connectionCGLsit As New List(Of String) From {"弯头_常规", "三通-常规", "四通_ 常规", "过渡件_常规", "活接头_常规", "管帽 _ 常规"}
    Public Shared connectionPVCLsit As New List(Of String) From {"弯头_PVC", "三通-PVC", "四通_ PVC ", "过渡件_PVC", "活接头_PVC", "管帽 _ PVC", "PVC - A"}
    Public Shared connectionDXGLsit As New List(Of String) From {"弯头_镀锌钢", "三通_镀锌钢", "四通_镀锌钢", "过渡件_镀锌钢", "活接头_镀锌钢", "管帽 _ 镀锌钢", "镀锌钢管 - A"}
    Public Shared loadDuctFamily() As String = {"矩形弯头-半径-法兰1", "矩形 T 形三通 - 斜接 - 法兰", "四通-矩形-底对齐", "矩形变径管 - 角度 - 法兰", "天方地圆 - 角度 - 法兰", "矩形到椭圆形过渡件-长度", "矩形活接头", "矩形堵头"}
    Public Shared loadFamily() As String = {"管帽 _ PVC", "管帽 _ 常规", "管帽 _ 镀锌钢", "过渡件_PVC", "过渡件_常规", "过渡件_镀锌钢", "活接头_PVC", "活接头_常规", "活接头_镀锌钢", "三通_镀锌钢", "三通-PVC", "三通-常规", "四通_ PVC ", "四通_ 常规", "四通_镀锌钢", "弯头_PVC", "弯头_常规", "弯头_镀锌钢"}
    Public Shared loadPTFamily() As String = {"上喷头-ELO 型-闭式 ", "上喷头-ESFR 型-闭式", "下喷头-ELO 型-闭式", "下喷头-ESFR 型-闭式"}
    Public Shared loadCableFamily() As String = {"CX-梯级式电缆桥架水平弯通", "CX-梯级式电缆桥架垂直凹弯通", "CX-梯级式电缆桥架垂直凸弯通", "CX-梯级式电缆桥架水平三通", "CX-梯级式电缆桥架水平四通", "CX-梯级式电缆桥架异径接头", "CX-梯级式电缆桥架活接头"}
    Public Shared PipeRuleGroupType As List(Of RoutingPreferenceRuleGroupType) = New List(Of RoutingPreferenceRuleGroupType) From
        {RoutingPreferenceRuleGroupType.Elbows, RoutingPreferenceRuleGroupType.Junctions, RoutingPreferenceRuleGroupType.Crosses, RoutingPreferenceRuleGroupType.Transitions, RoutingPreferenceRuleGroupType.Unions, RoutingPreferenceRuleGroupType.Caps, RoutingPreferenceRuleGroupType.Segments}
    Public Shared DuctRuleGroupType As List(Of RoutingPreferenceRuleGroupType) = New List(Of RoutingPreferenceRuleGroupType) From
        {RoutingPreferenceRuleGroupType.Elbows, RoutingPreferenceRuleGroupType.Junctions, RoutingPreferenceRuleGroupType.Crosses, RoutingPreferenceRuleGroupType.Transitions, RoutingPreferenceRuleGroupType.TransitionsRectangularToRound, RoutingPreferenceRuleGroupType.TransitionsRectangularToOval, RoutingPreferenceRuleGroupType.Unions, RoutingPreferenceRuleGroupType.Caps}
    Public Shared CableRuleGroupType As List(Of String) = New List(Of String) From
        {"水平弯头", "垂直内弯头", "垂直外弯头", "T 形三通", "交叉线", "过渡件", "活接头"}
    Public Shared PlumbingID As String = "8F58479F-450E-4FA4-83F5-156FFCE033EE"
    Public Shared HVACID As String = "05660247-06AC-425D-9478-325FA81F137A"
    Public Shared ElectricID As String = "0843A729-7E8A-4733-B7A8-BAAD137730CE"
    Public Shared bzKeys As List(Of String) = New List(Of String) From
        {"DN", "De", "φ", "D", "d"}
#End Region

    Public Shared Sub DeleExistInstanceByOver(ByVal MEPCurveList As List(Of MEPCurve), ByVal collectorList As List(Of MEPCurve))
        If MEPCurveList.Count = 0 OrElse collectorList.Count = 0 Then
            Exit Sub
        End If
        Dim existList = (From item In collectorList
                         Let a = Not MEPCurveList.Exists(Function(x) x.Id = item.Id)
                         Where a
                         Select item).ToList
        Dim ids = (From item In MEPCurveList Select item.Id).ToList
        Dim existIds = (From item In existList Select item.Id).ToList
        Dim tempView As View3D = RevitLibIxreVik.RevitClass.Create3DView(m_doc, "临时三维视图")
        If tempView Is Nothing Then
            Exit Sub
        End If
        Dim trans As New Transaction(m_doc, "delete MEPCurve")
        Try
            trans.Start()
            For Each mep In MEPCurveList
                Dim baseCurve = TryCast(mep.Location, LocationCurve).Curve
                If baseCurve Is Nothing Then
                    Continue For
                End If
                Dim bbox As BoundingBoxXYZ

                bbox = mep.get_BoundingBox(tempView)
                If bbox Is Nothing Then
                    Continue For
                End If
                Dim offset = New XYZ(0.164042, 0.164042, 0.164042)

                bbox.Min = New XYZ(bbox.Min.X - offset.X, bbox.Min.Y - offset.Y, bbox.Min.Z)
                bbox.Max = New XYZ(bbox.Max.X + offset.X, bbox.Max.Y + offset.Y, bbox.Max.Z)
                Dim bbFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(bbox.Min, bbox.Max))
                Dim insideFilter As BoundingBoxIsInsideFilter = New BoundingBoxIsInsideFilter(New Outline(bbox.Min, bbox.Max))
                Dim orFilter As LogicalOrFilter = New LogicalOrFilter(bbFilter, insideFilter)
                Dim elements As IList(Of Element) = (New FilteredElementCollector(m_doc)).OfClass(mep.GetType).OfCategory(CType(mep.Category.Id.IntegerValue, BuiltInCategory)).WherePasses(orFilter).Excluding(ids).ToElements()
                For i = elements.Count - 1 To 0 Step -1
                    Dim e = elements(i)
                    If Not e.IsValidObject OrElse Not existIds.Contains(e.Id) Then
                        Continue For
                    End If
                    Dim otherCurve = TryCast(e, MEPCurve)
                    Dim curve1 As Curve = Nothing
                    If otherCurve.GetTypeId.IntegerValue <> mep.GetTypeId.IntegerValue OrElse otherCurve.MEPSystem.GetTypeId.IntegerValue <> mep.MEPSystem.GetTypeId.IntegerValue Then
                        Continue For
                    End If
                    If RevitLibIxreVik.RevitVersionClass.GetElemParameter(otherCurve, "尺寸") IsNot Nothing AndAlso RevitLibIxreVik.RevitVersionClass.GetElemParameter(mep, "尺寸") IsNot Nothing Then
                        If RevitLibIxreVik.RevitVersionClass.GetElemParameter(otherCurve, "尺寸").AsString() <> RevitLibIxreVik.RevitVersionClass.GetElemParameter(mep, "尺寸").AsString() Then
                            Continue For
                        End If
                    End If
                    Try
                        curve1 = TryCast(otherCurve.Location, LocationCurve).Curve
                    Catch ex As Exception

                    End Try
                    If curve1 Is Nothing OrElse mep.Id = otherCurve.Id Then
                        Continue For
                    End If
                    Dim pt1 = New PointDouble(baseCurve.GetEndPoint(0).X * 304.8, baseCurve.GetEndPoint(0).Y * 304.8)
                    Dim pt2 = New PointDouble(baseCurve.GetEndPoint(1).X * 304.8, baseCurve.GetEndPoint(1).Y * 304.8)
                    Dim geometryline = ConstructGraphy(pt1, pt2)
                    If GeometryCalculation.CurveOnCurve(curve1, baseCurve, False) Then
                        Dim conns = GetConnectors(otherCurve)
                        m_doc.Delete(otherCurve.Id)
                        existList.Remove(otherCurve)
                        For Each conn In conns
                            If Not conn.IsValidObject Then
                                Continue For
                            End If
                            '删除Tap Or Cap
                            If Not conn.Owner Is Nothing AndAlso TypeOf conn.Owner Is FamilyInstance Then
                                m_doc.Delete(conn.Owner.Id)
                            End If
                        Next
                    End If
                Next
            Next
        Catch ex As Exception
        Finally
            trans.Commit()
        End Try
    End Sub

    Private Shared Function OrderMepCurve(ByVal MEPCurveList As List(Of MEPCurve)) As List(Of MEPCurve)
        For i = 0 To MEPCurveList.Count - 1
            For j = i + 1 To MEPCurveList.Count - 1
                Dim curve1 = TryCast(MEPCurveList(i).Location, LocationCurve).Curve
                If curve1 Is Nothing Then Continue For
                Dim pt1 = New PointDouble(curve1.GetEndPoint(0).X * 304.8, curve1.GetEndPoint(0).Y * 304.8)
                Dim pt2 = New PointDouble(curve1.GetEndPoint(1).X * 304.8, curve1.GetEndPoint(1).Y * 304.8)
                Dim curve2 = TryCast(MEPCurveList(j).Location, LocationCurve).Curve
                If curve2 Is Nothing Then Continue For
                Dim pt3 = New PointDouble(curve2.GetEndPoint(0).X * 304.8, curve2.GetEndPoint(0).Y * 304.8)
                Dim pt4 = New PointDouble(curve2.GetEndPoint(1).X * 304.8, curve2.GetEndPoint(1).Y * 304.8)
                If ComponentLib.OrderClass.Compare(pt1, pt2, pt3, pt4) Then
                    Dim temp = MEPCurveList(i)
                    MEPCurveList(i) = MEPCurveList(j)
                    MEPCurveList(j) = temp
                End If
            Next
        Next
        Return MEPCurveList
    End Function

#Region "刷新删除重叠"
    Public Shared Sub DeleExistInstanceByOver(ByVal InstanceList As List(Of FamilyInstance), ByVal collectorList As List(Of Element))
        If InstanceList.Count = 0 OrElse collectorList.Count = 0 Then
            Exit Sub
        End If
        Dim existList = (From item In collectorList
                         Let a = Not InstanceList.Exists(Function(x) x.Id = item.Id)
                         Where a
                         Select item).ToList
        For Each instance In InstanceList
            Dim pt1 As XYZ = TryCast(instance.Location, LocationPoint).Point
            If pt1 Is Nothing Then Continue For
            Dim index = 0
            While index <= existList.Count - 1
                Dim e = existList(index)
                If Not e.IsValidObject Then
                    index += 1
                    Continue While
                End If
                Dim pt2 As XYZ = Nothing
                Try
                    pt2 = TryCast(e.Location, LocationPoint).Point
                Catch ex As Exception
                End Try
                If instance.Id = e.Id OrElse pt2 Is Nothing Then
                    index += 1
                    Continue While
                End If
                Dim bound1 = instance.get_BoundingBox(m_doc.GetElement(instance.OwnerViewId))
                Dim bound2 = e.get_BoundingBox(m_doc.GetElement(e.OwnerViewId))
                If bound1 Is Nothing OrElse bound2 Is Nothing Then
                    index += 1
                    Continue While
                End If
                Dim mbr1 = New MBRDoubleVar()
                mbr1.XMax = bound1.Max.X * 304.8
                mbr1.YMax = bound1.Max.Y * 304.8
                mbr1.XMin = bound1.Min.X * 304.8
                mbr1.YMin = bound1.Min.Y * 304.8
                Dim mbr2 = New MBRDoubleVar()
                mbr2.XMax = bound2.Max.X * 304.8
                mbr2.YMax = bound2.Max.Y * 304.8
                mbr2.XMin = bound2.Min.X * 304.8
                mbr2.YMin = bound2.Min.Y * 304.8
                Dim EndOver = False
                Dim geometry = Graphics2D.GetLocationGraphy(m_doc, m_app, e)
                If pt2.IsAlmostEqualTo(pt1) Then
                    m_doc.Delete(e.Id)
                    existList.RemoveAt(index)
                    EndOver = True
                    If EndOver Then
                        Exit While
                    End If
                Else
                    If OverlayClass.IsMbrOver(mbr1, mbr2) Then
                        m_doc.Delete(e.Id)
                        existList.RemoveAt(index)
                        EndOver = True
                        If EndOver Then
                            Exit While
                        End If
                    Else
                        index += 1
                    End If
                End If
            End While
        Next
    End Sub
#End Region


    Public Shared Function CreateRedCloud(ByVal LineList As List(Of MEPCurve), ByVal maxLen As Double, ByVal type As String) As List(Of RevisionCloud)
        Dim RevisionCloud = New List(Of RevisionCloud)
        Dim existRCList = New List(Of Element)
        Dim collector = New FilteredElementCollector(m_doc).OfClass(GetType(RevisionCloud)).OfCategory(BuiltInCategory.OST_RevisionClouds)
        If collector IsNot Nothing Then
            existRCList = collector.ToList
        End If
        For i = LineList.Count - 1 To 0 Step -1
            Dim mepLine = LineList(i)
            Dim locCurve As Curve = Nothing
            locCurve = TryCast(mepLine.Location, LocationCurve).Curve
            If locCurve Is Nothing Then Continue For
            Dim pt1 = locCurve.GetEndPoint(0)
            Dim pt2 = locCurve.GetEndPoint(1)
            Dim result = FMPublicBLL.IsConnectedNearByXYZ(pt1, mepLine)
            If Not result Then Continue For
            Dim result2 = FMPublicBLL.IsConnectedNearByXYZ(pt2, mepLine)
            If result2 Then
                LineList.RemoveAt(i)
            End If
        Next
        Dim trans As New Transaction(m_doc, "careteRC")
        Try
            Dim drawPtList = New List(Of XYZ)
            trans.Start()
            For i = 0 To LineList.Count - 1
                Dim mepLine = LineList(i)
                Dim locCurve As Curve = Nothing
                locCurve = TryCast(mepLine.Location, LocationCurve).Curve
                If locCurve Is Nothing Then Continue For
                Dim pt1 = locCurve.GetEndPoint(0)
                Dim pt2 = locCurve.GetEndPoint(1)
                Dim result = FMPublicBLL.IsConnectedNearByXYZ(pt1, mepLine)
                If Not result Then
                    For j = i + 1 To LineList.Count - 1
                        Dim line2 = LineList(j)
                        Dim rc = JudegeIsConnected(mepLine, line2, maxLen, 1, drawPtList, type)
                        If rc Is Nothing Then
                            Continue For
                        End If
                        RevisionCloud.Add(rc)
                    Next
                End If
                result = FMPublicBLL.IsConnectedNearByXYZ(pt2, mepLine)
                If Not result Then
                    For j = i + 1 To LineList.Count - 1
                        Dim line2 = LineList(j)
                        Dim rc = JudegeIsConnected(mepLine, line2, maxLen, 2, drawPtList, type)
                        If rc Is Nothing Then
                            Continue For
                        End If
                        RevisionCloud.Add(rc)
                    Next
                End If
            Next
        Catch ex As Exception
        Finally
            trans.Commit()
        End Try
        DeleteCloundLine(RevisionCloud, existRCList)
        Return RevisionCloud
    End Function

    ''' <summary>
    ''' 根据距离判断管道端点是否需要进行连接处理
    ''' </summary>
    ''' <param name="whichPt">1:第一个端点 2：第二个端点</param>
    Public Shared Function JudegeIsConnected(ByVal line1 As MEPCurve, ByVal line2 As MEPCurve, ByVal maxLen As Double, ByVal whichPt As Integer, ByRef drawPtList As List(Of XYZ), ByVal type As String) As RevisionCloud
        Dim rc As RevisionCloud = Nothing
        Dim curve1 = TryCast(line1.Location, LocationCurve).Curve
        Dim pt11 = curve1.GetEndPoint(0)
        Dim pt12 = curve1.GetEndPoint(1)

        Dim curve2 = TryCast(line2.Location, LocationCurve).Curve
        Dim pt21 = curve2.GetEndPoint(0)
        Dim pt22 = curve2.GetEndPoint(1)

        Dim width1 As Double, width2 As Double
        If type = "1" Then
            width1 = line1.LookupParameter("直径").AsDouble * 304.8
            width2 = line2.LookupParameter("直径").AsDouble * 304.8
        ElseIf type = "2" Then
            width1 = line1.LookupParameter("宽度").AsDouble * 304.8
            width2 = line2.LookupParameter("宽度").AsDouble * 304.8
        End If

        Dim OS = curve1.GetEndPoint(0).Z
        Dim OS2 = Math.Abs(OS - curve2.GetEndPoint(0).Z) * 304.8
        If OS2 > width1 AndAlso OS2 > width2 Then
            Return Nothing
        End If
        Dim OS3 = Math.Abs(OS + curve2.GetEndPoint(0).Z) / 2
        Dim p11 = New PointDouble(pt11.X * 304.8, pt11.Y * 304.8)
        Dim p12 = New PointDouble(pt12.X * 304.8, pt12.Y * 304.8)
        Dim geometry1 = ConstructGraphy(p11, p12)
        Dim p21 = New PointDouble(pt21.X * 304.8, pt21.Y * 304.8)
        Dim p22 = New PointDouble(pt22.X * 304.8, pt22.Y * 304.8)
        Dim geometry2 = ConstructGraphy(p21, p22)
        Dim drawPt As New PointDouble
        If whichPt = 1 Then
            drawPt = p11
        ElseIf whichPt = 2 Then
            drawPt = p12
        End If
        '平行
        If GeometryCalculation.IsParallelAndEqualLine(curve1, curve2) Then
            Dim dis = GetMinPtToLine(drawPt, p21, p22)
            If dis > maxLen Then
                Return Nothing
            End If
            Dim dis1 = CalcDistance(drawPt, p21)
            Dim dis2 = CalcDistance(drawPt, p22)
            Dim drawPt1 As XYZ = Nothing
            Dim dis4 As Double
            If dis1 < dis2 Then
                Dim result1 = FMPublicBLL.IsConnectedNearByXYZ(pt21, line2)
                If result1 Then
                    Return Nothing
                End If
                dis4 = dis1 / 2 / 304.8
                If dis4 * 304.8 < 150 Then
                    dis4 = 150 / 304.8
                End If
                drawPt1 = New XYZ((drawPt.X + p21.X) / 2 / 304.8 - dis4, (drawPt.Y + p21.Y) / 2 / 304.8, OS3)
            Else
                Dim result1 = FMPublicBLL.IsConnectedNearByXYZ(pt22, line2)
                If result1 Then
                    Return Nothing
                End If
                dis4 = dis2 / 2 / 304.8
                If dis4 * 304.8 < 150 Then
                    dis4 = 150 / 304.8
                End If
                drawPt1 = New XYZ((drawPt.X + p22.X) / 2 / 304.8 - dis4, (drawPt.Y + p22.Y) / 2 / 304.8, OS3)
            End If
            If drawPt1 Is Nothing Then
                Return Nothing
            End If
            rc = DrawRevisionCloud(drawPt1, dis4)
        ElseIf LayerObjectClass.IsIntersection(geometry1, geometry2) Then
            Dim intersectionPt = LayerObjectClass.GetTowGraphyPt(geometry1, geometry2)
            If IsSamePoint(p21, intersectionPt, 50) Then
                Dim result1 = FMPublicBLL.IsConnectedNearByXYZ(pt21, line2)
                If result1 Then
                    Return Nothing
                End If
            ElseIf IsSamePoint(p22, intersectionPt, 50) Then
                Dim result1 = FMPublicBLL.IsConnectedNearByXYZ(pt22, line2)
                If result1 Then
                    Return Nothing
                End If
            End If
            Dim dis4 As Double
            If width1 >= width2 AndAlso width1 > 150 Then
                dis4 = width1 / 304.8
            ElseIf width2 >= width1 AndAlso width2 > 150 Then
                dis4 = width2 / 304.8
            Else
                dis4 = 150 / 304.8
            End If
            Dim pt = New XYZ(intersectionPt.X / 304.8 - dis4, intersectionPt.Y / 304.8, OS)
            rc = DrawRevisionCloud(pt, dis4)
        End If
        Return rc
    End Function

    Public Shared Sub DeleteCloundLine(ByRef RevisionCloud As List(Of RevisionCloud), ByVal existRCList As List(Of Element))
        Dim trans1 = New Transaction(m_doc, "Delete RC")
        Dim i = 0
        Dim j = 0
        Dim deleReulst As Boolean = False
        Try
            trans1.Start()
            While i <= RevisionCloud.Count - 1
                Dim rc1 = RevisionCloud(i)
                If Not rc1.IsValidObject Then
                    i += 1
                    Continue While
                End If
                j = i + 1
                deleReulst = False
                While j <= RevisionCloud.Count - 1
                    Dim rc2 = RevisionCloud(j)
                    If Not rc2.IsValidObject Then
                        j += 1
                        Continue While
                    End If
                    Dim result = DeleteRCByInter(rc1, rc2)
                    If result <> 0 Then
                        If result = 1 Then
                            RevisionCloud.RemoveAt(i)
                        Else
                            RevisionCloud.RemoveAt(j)
                        End If
                        deleReulst = True
                        Exit While
                    End If
                    j += 1
                End While
                If deleReulst Then
                    Continue While
                End If
                i += 1
            End While
        Catch ex As Exception
        Finally
            trans1.Commit()
        End Try
        Try
            trans1.Start()
            For i = 0 To RevisionCloud.Count - 1
                Dim rc1 = RevisionCloud(i)
                DeleRCByOver(rc1, existRCList)
            Next
        Catch ex As Exception
        Finally
            trans1.Commit()
        End Try
    End Sub

    Public Shared Function DeleteRCByInter(ByVal Revision1 As RevisionCloud, ByVal Revision2 As RevisionCloud) As Integer
        Dim bound1 = Revision1.get_BoundingBox(m_doc.GetElement(Revision1.OwnerViewId))
        Dim bound2 = Revision2.get_BoundingBox(m_doc.GetElement(Revision2.OwnerViewId))
        If bound1 Is Nothing OrElse bound2 Is Nothing Then
            Return 0
        End If
        Dim mbr1 = New MBRDoubleVar()
        mbr1.XMax = bound1.Max.X * 304.8
        mbr1.YMax = bound1.Max.Y * 304.8
        mbr1.XMin = bound1.Min.X * 304.8
        mbr1.YMin = bound1.Min.Y * 304.8
        Dim mbr2 = New MBRDoubleVar()
        mbr2.XMax = bound2.Max.X * 304.8
        mbr2.YMax = bound2.Max.Y * 304.8
        mbr2.XMin = bound2.Min.X * 304.8
        mbr2.YMin = bound2.Min.Y * 304.8
        Dim polyLine1 = RebarChange.CADCommGraphyClass.GetUnionGraphyByMbr(mbr1)
        Dim polyLine2 = RebarChange.CADCommGraphyClass.GetUnionGraphyByMbr(mbr2)
        Dim OverBlock() As UnionBlock = Nothing
        OverlayClass.GetOverGraphy(Nothing, polyLine1, polyLine2, OverBlock)
        If (OverBlock Is Nothing OrElse OverBlock.Count = 0) AndAlso
            Not OverlayClass.IsMbrOver(mbr1, mbr2) AndAlso
            Not LayerObjectClass.IsFullContain(polyLine1, polyLine2) AndAlso
            Not LayerObjectClass.IsFullContain(polyLine2, polyLine1) Then
            Return 0
        End If
        Dim length1 = Math.Abs(bound1.Max.X - bound1.Min.X)
        Dim length2 = Math.Abs(bound2.Max.X - bound2.Min.X)
        If length1 > length2 Then
            m_doc.Delete(Revision2.Id)
            Return 2
        Else
            m_doc.Delete(Revision1.Id)
            Return 1
        End If
    End Function

    Public Shared Sub DeleRCByOver(ByVal elem1 As Element, ByRef RCList As List(Of Element))
        If RCList.Count = 0 Then
            Exit Sub
        End If
        Dim bound As BoundingBoxXYZ = elem1.get_BoundingBox(m_doc.GetElement(elem1.OwnerViewId))
        If bound Is Nothing Then
            Return
        End If
        Dim mbr1 = New MBRDoubleVar()
        mbr1.XMax = bound.Max.X * 304.8
        mbr1.YMax = bound.Max.Y * 304.8
        mbr1.XMin = bound.Min.X * 304.8
        mbr1.YMin = bound.Min.Y * 304.8
        Dim index = 0
        While index <= RCList.Count - 1
            Dim e = RCList(index)
            If Not e.IsValidObject Then
                index += 1
                Continue While
            End If
            Dim bound2 = e.get_BoundingBox(m_doc.GetElement(e.OwnerViewId))
            If bound2 Is Nothing Then
                index += 1
                Continue While
            End If
            Dim mbr2 = New MBRDoubleVar()
            mbr2.XMax = bound2.Max.X * 304.8
            mbr2.YMax = bound2.Max.Y * 304.8
            mbr2.XMin = bound2.Min.X * 304.8
            mbr2.YMin = bound2.Min.Y * 304.8
            If Not OverlayClass.IsMbrOver(mbr1, mbr2) Then
                index += 1
                Continue While
            End If
            m_doc.Delete(e.Id)
            RCList.RemoveAt(index)
            Return '删除即停止循环
        End While
    End Sub

    Public Shared Function DrawRevisionCloud(ByVal pt As XYZ, ByVal distance As Double) As RevisionCloud
        Dim newRevision = Revision.Create(m_doc)
        Dim result As RevisionCloud
        Dim rectangleCurves As List(Of Curve) = New List(Of Curve)()
        rectangleCurves.Add(Line.CreateBound(pt, New XYZ(pt.X + distance, pt.Y + distance, pt.Z)))
        rectangleCurves.Add(Line.CreateBound(New XYZ(pt.X + distance, pt.Y + distance, pt.Z), New XYZ(pt.X + distance * 2, pt.Y, pt.Z)))
        rectangleCurves.Add(Line.CreateBound(New XYZ(pt.X + distance * 2, pt.Y, pt.Z), New XYZ(pt.X + distance, pt.Y - distance, pt.Z)))
        rectangleCurves.Add(Line.CreateBound(New XYZ(pt.X + distance, pt.Y - distance, pt.Z), New XYZ(pt.X, pt.Y, pt.Z)))
        result = RevisionCloud.Create(m_doc, m_doc.ActiveView, newRevision.Id, rectangleCurves)
        Return result

    End Function

    Public Shared Function GetConnectors(ByVal mep As MEPCurve) As List(Of Connector)
        Dim connList = New List(Of Connector)
        Dim connectors = mep.ConnectorManager.Connectors.ForwardIterator
        While connectors.MoveNext
            Dim conn = TryCast(connectors.Current, Connector)
            If Not conn.IsConnected Then
                Continue While
            End If
            If conn.ConnectorType <> ConnectorType.End AndAlso conn.ConnectorType <> ConnectorType.Curve AndAlso conn.ConnectorType <> ConnectorType.Physical Then
                Continue While
            End If
            For Each con As Connector In conn.AllRefs
                connList.Add(con)
            Next
        End While
        Return connList
    End Function

    Public Shared Function GetConnectors(ByVal Connectors As Connector) As List(Of Connector)
        Dim connList = New List(Of Connector)
        Dim connectors1 = Connectors.ConnectorManager.Connectors.ForwardIterator
        While connectors1.MoveNext
            Dim conn = TryCast(connectors1.Current, Connector)
            If conn.IsConnected Then
                If conn.ConnectorType = ConnectorType.End OrElse conn.ConnectorType = ConnectorType.Curve OrElse conn.ConnectorType = ConnectorType.Physical Then
                    For Each con As Connector In conn.AllRefs
                        connList.Add(con)
                    Next
                End If
            End If
        End While
        Return connList
    End Function

    Public Shared Function CreateNewType(ByVal typeName As String) As PipeType
        Dim collector = New FilteredElementCollector(m_doc)
        Dim collectorList = collector.OfClass(GetType(PipeType)).ToElements
        Dim singlType As PipeType = Nothing
        For Each typeElem In collectorList
            If typeElem.Name = typeName Then
                singlType = typeElem
            End If
        Next
        If singlType Is Nothing Then
            Dim trans = New Transaction(m_doc, "Create PipeType")
            Try
                trans.Start()
                singlType = DirectCast(collectorList.First, PipeType).Duplicate(typeName)
            Catch ex As Exception
            Finally
                trans.Commit()
            End Try
        End If
        Return singlType
    End Function

    Public Shared Function CreateNewDuctType(ByVal typeName As String) As DuctType
        Dim collector = New FilteredElementCollector(m_doc)
        Dim collectorList = collector.OfClass(GetType(DuctType)).ToElements
        Dim singlType As DuctType = Nothing
        For Each typeElem In collectorList
            If DirectCast(typeElem, DuctType).FamilyName = "矩形风管" Then
                If typeElem.Name = typeName Then
                    singlType = typeElem
                End If
            End If
        Next
        If singlType Is Nothing Then
            Dim trans = New Transaction(m_doc, "Create DuctType")
            Try
                trans.Start()
                singlType = DirectCast(collectorList.Where(Function(x) DirectCast(x, DuctType).FamilyName = "矩形风管").First, DuctType).Duplicate(typeName)
            Catch ex As Exception
            Finally
                trans.Commit()
            End Try
        End If
        Return singlType
    End Function

    Public Shared Function CreateNewCableTrayType(ByVal typeName As String) As CableTrayType
        Dim collector = New FilteredElementCollector(m_doc)
        Dim collectorList = collector.OfClass(GetType(CableTrayType)).ToElements
        Dim singlType As CableTrayType = Nothing
        For Each typeElem In collectorList
            If DirectCast(typeElem, CableTrayType).FamilyName = "带配件的电缆桥架" Then
                If typeElem.Name = typeName Then
                    singlType = typeElem
                End If
            End If
        Next
        If singlType Is Nothing Then
            Dim trans = New Transaction(m_doc, "Create CableTrayType")
            Try
                trans.Start()
                Dim collectorList1 = collectorList.Where(Function(x) DirectCast(x, CableTrayType).FamilyName = "带配件的电缆桥架" AndAlso x.Name.Contains("梯级"))
                If collectorList1 IsNot Nothing AndAlso collectorList1.Count > 0 Then
                    singlType = DirectCast(collectorList1.ToList().Item(0), CableTrayType).Duplicate(typeName)
                Else
                    singlType = DirectCast(collectorList.Where(Function(x) DirectCast(x, CableTrayType).FamilyName = "带配件的电缆桥架").First, CableTrayType).Duplicate(typeName)
                End If

            Catch ex As Exception
            Finally
                trans.Commit()
            End Try
        End If
        Return singlType
    End Function

    Public Shared Sub SetPreferenceManager(ByVal elemid As ElementId, ByVal typeName As String)
        If elemid Is Nothing Then
            Exit Sub
        End If
        Dim elem = m_doc.GetElement(elemid)
        Dim curveType As MEPCurveType = Nothing
        If TypeOf elem Is PipeType Then
            curveType = DirectCast(elem, PipeType)
        ElseIf TypeOf elem Is DuctType Then
            curveType = DirectCast(elem, DuctType)
        Else
            Exit Sub
        End If
        Dim collector = (New FilteredElementCollector(m_doc))
        collector.OfClass(GetType(PipeSegment))
        Dim pipeTypeDic = New Dictionary(Of String, Element)
        For Each segmentElem In collector.ToList
            If Not pipeTypeDic.ContainsKey(segmentElem.Name) Then
                pipeTypeDic.Add(segmentElem.Name, segmentElem)
            End If
        Next
        Dim loadFamilySymbol = RevitCPUClass.GetPojectFamilySymbol()
        Dim prefManager As RoutingPreferenceManager = curveType.RoutingPreferenceManager
        Dim Connection As Dictionary(Of RoutingPreferenceRuleGroupType, String)
        Connection = New Dictionary(Of RoutingPreferenceRuleGroupType, String)
        Dim AddPreferenceGroup As List(Of RoutingPreferenceRuleGroupType) = Nothing
        Dim AddLoadFamilyList As List(Of String) = Nothing
        Select Case typeName
            Case "PVC"
                AddLoadFamilyList = connectionPVCLsit
                AddPreferenceGroup = PipeRuleGroupType
            Case "标准"
                AddLoadFamilyList = connectionCGLsit
                AddPreferenceGroup = PipeRuleGroupType
            Case "镀锌钢"
                AddLoadFamilyList = connectionDXGLsit
                AddPreferenceGroup = PipeRuleGroupType
            Case "CX标准风管"
                AddLoadFamilyList = loadDuctFamily.ToList
                AddPreferenceGroup = DuctRuleGroupType
        End Select

        For i = 0 To AddLoadFamilyList.Count - 1
            Dim familyName = AddLoadFamilyList(i)
            Dim ruleGroup = AddPreferenceGroup(i)
            Dim isCon = False
            Dim number = prefManager.GetNumberOfRules(ruleGroup)
            For j = 0 To number - 1
                Dim rule = prefManager.GetRule(ruleGroup, j)
                If Not rule.MEPPartId Is Nothing Then
                    Dim mepPartElem = m_doc.GetElement(rule.MEPPartId)
                    If mepPartElem Is Nothing Then
                        Continue For
                    End If
                    Dim partSymbol = TryCast(mepPartElem, FamilySymbol)
                    Dim partSegment = TryCast(mepPartElem, PipeSegment)
                    If partSymbol IsNot Nothing AndAlso partSymbol.FamilyName.Trim = familyName.Trim Then
                        isCon = True
                        Exit For
                    ElseIf partSegment IsNot Nothing AndAlso partSegment.Name.Trim = familyName.Trim Then
                        isCon = True
                        Exit For
                    End If
                End If
            Next
            If isCon Then Continue For
            Dim prefRule As RoutingPreferenceRule = Nothing
            Dim loadFamilyId As ElementId = Nothing
            If ruleGroup = RoutingPreferenceRuleGroupType.Segments Then
                If pipeTypeDic.ContainsKey(familyName) Then
                    loadFamilyId = pipeTypeDic(familyName).Id
                    prefRule = AddRule(loadFamilyId, False)
                End If
            ElseIf typeName.Contains("CX标准风管") Then
                If loadFamilySymbol.ContainsKey(familyName) Then
                    loadFamilyId = loadFamilySymbol(familyName).Id
                    prefRule = AddRule(loadFamilyId, False)
                End If
            Else
                If loadFamilySymbol.ContainsKey(familyName) Then
                    loadFamilyId = loadFamilySymbol(familyName).Id
                    prefRule = AddRule(loadFamilyId, True)
                End If
            End If
            If prefRule Is Nothing Then
                Continue For
            End If
            prefManager.AddRule(ruleGroup, prefRule, number)
        Next
    End Sub

    Public Shared Function AddRule(ByVal elemid As ElementId, ByVal isCriterion As Boolean) As RoutingPreferenceRule
        If elemid Is Nothing Then
            Return Nothing
        End If
        Dim prefRule As New RoutingPreferenceRule(elemid, "alnelor")
        If isCriterion Then
            Dim crit As New PrimarySizeCriterion(-1.0E+30, 1.0E+30)
            prefRule.AddCriterion(crit)
        End If
        Return prefRule
    End Function

    Public Shared Sub SetCableConnection(ByVal elemid As ElementId, ByVal typeName As String)
        If elemid Is Nothing Then
            Exit Sub
        End If
        Dim elem = m_doc.GetElement(elemid)
        Dim trayType As MEPCurveType = Nothing
        If TypeOf elem Is CableTrayType Then
            trayType = DirectCast(elem, CableTrayType)
        Else
            Exit Sub
        End If
        Dim loadFamilySymbol = RevitCPUClass.GetPojectFamilySymbol()
        Dim Connection As Dictionary(Of RoutingPreferenceRuleGroupType, String)
        Connection = New Dictionary(Of RoutingPreferenceRuleGroupType, String)
        Dim AddLoadFamilyList As List(Of String) = AZFMCommMethod.loadCableFamily.ToList
        Dim AddPreferenceGroup As List(Of String) = CableRuleGroupType
        For i = 0 To AddLoadFamilyList.Count - 1
            Dim familyName = AddLoadFamilyList(i)
            Dim ruleGroupName = AddPreferenceGroup(i)
            Dim loadFamilyId As ElementId = Nothing
            If loadFamilySymbol.ContainsKey(familyName) Then
                loadFamilyId = loadFamilySymbol(familyName).Id
                RevitLibIxreVik.RevitVersionClass.GetElemParameter(trayType, ruleGroupName).Set(loadFamilyId)
            End If
        Next
    End Sub


    Public Shared Function UnionLine(ByVal lineObj1 As PolyLineBlock, ByVal lineObj2 As PolyLineBlock) As PolyLineBlock
        Dim line1Pt1, line1Pt2 As PointDouble
        lineObj1.GetBegEndPoint(line1Pt1, line1Pt2)
        Dim line2Pt1, line2Pt2 As PointDouble
        lineObj2.GetBegEndPoint(line2Pt1, line2Pt2)
        Dim dic = New Dictionary(Of Double, PointDouble())
        If Not dic.ContainsKey(CalcDistance(line1Pt2, line2Pt1)) Then
            dic.Add(CalcDistance(line1Pt2, line2Pt1), {line1Pt2, line2Pt1})
        End If
        If Not dic.ContainsKey(CalcDistance(line1Pt2, line2Pt2)) Then
            dic.Add(CalcDistance(line1Pt2, line2Pt2), {line1Pt2, line2Pt2})
        End If
        If Not dic.ContainsKey(CalcDistance(line1Pt1, line2Pt1)) Then
            dic.Add(CalcDistance(line1Pt1, line2Pt1), {line1Pt1, line2Pt1})
        End If
        If Not dic.ContainsKey(CalcDistance(line1Pt1, line2Pt2)) Then
            dic.Add(CalcDistance(line1Pt1, line2Pt2), {line1Pt1, line2Pt2})
        End If
        Dim dis = dic.Keys.Max
        Dim pts = dic(dis)
        If dis < lineObj1.CalcLen OrElse dis < lineObj2.CalcLen Then
            Return Nothing
        End If
        Dim geometryLine = TryCast(ConstructGraphy(pts(0), pts(1)), PolyLineBlock)
        Return geometryLine
    End Function

    Public Shared Function CreateLightFixtureOnFace(ByVal symbol As FamilySymbol, ByVal xyz As XYZ, ByVal hostObj As Element, ByVal faceDirection As String) As FamilyInstance
        Dim lev0 = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim faceList = RevitGeometryClass.GetFaceFromElement(hostObj, faceDirection)
        Dim distance As Double = Double.MaxValue
        Dim lastFace As Face = Nothing
        Dim lastRef As Reference = Nothing
        Dim lastXyz As XYZ = Nothing
        For Each faceItem In faceList
            Dim planeface = faceItem.Value
            Dim bbox = planeface.GetBoundingBox()
            Dim midparam = (bbox.Max + bbox.Min) / 2
            Dim pfmid = planeface.Evaluate(midparam)
            Dim eptFace As IntersectionResult = Nothing
            Dim pt As XYZ = Nothing
            If faceDirection = "side" Then
                pt = New XYZ(xyz.X, xyz.Y, pfmid.Z)
            Else
                pt = xyz
            End If
            eptFace = planeface.Project(pt)
            Dim polyLine As GraphicsBlock = Nothing
            polyLine = Graphics2D.GetAreaGraphyByFace(planeface)
            If eptFace IsNot Nothing Then
                If distance >= eptFace.Distance Then
                    distance = eptFace.Distance
                    lastXyz = eptFace.XYZPoint
                    lastFace = planeface
                    lastRef = faceItem.Key
                End If
            End If
        Next
        If lastRef Is Nothing Then
            Return Nothing
        End If
        xyz = New XYZ(lastXyz.X, lastXyz.Y, lev0.Elevation)
        Dim newInstance = m_doc.Create.NewFamilyInstance(lastRef, xyz, (New XYZ(0, 0, 0)), symbol)
        newInstance.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM).Set(lev0.Id)
        Return newInstance
    End Function

    Public Shared Sub AddSharedParameter()
        Dim bindingMap = m_doc.ParameterBindings
        Dim iterator As DefinitionBindingMapIterator = bindingMap.ForwardIterator
        While iterator.MoveNext
            Dim def = iterator.Key
            Dim defName = def.Name
            If defName = "管道编号" Then
                Return
            End If
        End While
        Dim app = m_doc.Application
        Dim sharedFilePre = app.SharedParametersFilename
        Dim sharedFile As DefinitionFile = GetSharedParameterFile(m_app)
        Dim defGroup As DefinitionGroup = sharedFile.Groups("ScheduleParamsGroup")
        If defGroup Is Nothing Then
            defGroup = sharedFile.Groups.Create("ScheduleParamsGroup")
        End If
        Dim definition1 As Definition = defGroup.Definitions("管道编号")
        If definition1 Is Nothing Then
            Dim opt As ExternalDefinitionCreationOptions = RevitLibIxreVik.RevitVersionClass.ExternalDefinitionCreationOptions("管道编号")
            definition1 = defGroup.Definitions.Create(opt)
        End If
        Dim ibind As Binding = m_doc.ParameterBindings.Item(definition1)
        Dim cat As Category = m_doc.Settings.Categories.Item(BuiltInCategory.OST_PipeCurves)
        If TypeOf (ibind) Is InstanceBinding Then
            ' Check whether the binding applies to pipes, if not, add it.
            If Not CType(ibind, InstanceBinding).Categories.Contains(cat) Then
                Dim inBind1 As InstanceBinding = TryCast(ibind, InstanceBinding)
                inBind1.Categories.Insert(cat)
                m_doc.ParameterBindings.ReInsert(definition1, inBind1, BuiltInParameterGroup.PG_IDENTITY_DATA)
            End If
        Else
            Dim catset As CategorySet = New CategorySet()
            catset.Insert(cat)
            Dim ib As Binding = New InstanceBinding(catset)
            If ibind Is Nothing Then
                m_doc.ParameterBindings.Insert(definition1, ib, BuiltInParameterGroup.PG_IDENTITY_DATA)
            End If
        End If
        app.SharedParametersFilename = sharedFilePre
    End Sub

    Public Shared Function GetSharedParameterFile(ByVal m_app As Autodesk.Revit.ApplicationServices.Application) As DefinitionFile
        Dim sharedFile As DefinitionFile = Nothing
        Dim n As Integer = 0
        While n < 100 And sharedFile Is Nothing
            sharedFile = m_app.OpenSharedParameterFile
            If sharedFile Is Nothing Then
                Dim FileAddress As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\\MultiplanarParameterFiles.txt"
                Dim sFile As New System.Text.StringBuilder
                sFile.AppendLine("# This is a Revit shared parameter file.")
                sFile.AppendLine("# Do not edit manually.")
                sFile.AppendLine("*META" & ControlChars.Tab & "VERSION" & ControlChars.Tab & "MINVERSION")
                sFile.AppendLine("META" & ControlChars.Tab & "2" & ControlChars.Tab & "1")
                sFile.AppendLine("*GROUP" & ControlChars.Tab & "ID" & ControlChars.Tab & "NAME")
                sFile.AppendLine("*PARAM" & ControlChars.Tab & "GUID" & ControlChars.Tab & "NAME" & ControlChars.Tab & "DATATYPE" & ControlChars.Tab & "DATACATEGORY" & ControlChars.Tab & "GROUP" & ControlChars.Tab & "VISIBLE")
                System.IO.File.WriteAllText(FileAddress, sFile.ToString())
                m_app.SharedParametersFilename = FileAddress
            End If
            n += 1
        End While
        Return sharedFile
    End Function

    Public Shared Function DrawPipe(ByVal m_doc As Document, ByVal curve As Curve, ByVal pipesystemTypeId As ElementId, ByVal typeId As ElementId) As Plumbing.Pipe

        Dim lev = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim newPipe As Plumbing.Pipe = Plumbing.Pipe.Create(m_doc, pipesystemTypeId, typeId, lev.Id, curve.GetEndPoint(0), curve.GetEndPoint(1))
        Return newPipe
    End Function

    Public Shared Function GetVerticalPipe() As List(Of MEPCurve)
        Dim collector = (New FilteredElementCollector(m_doc, m_doc.ActiveView.Id)).OfClass(GetType(Plumbing.Pipe)).OfCategory(BuiltInCategory.OST_PipeCurves)
        Dim collectorList = collector.ToList
        Dim result = New List(Of MEPCurve)
        For i = collectorList.Count - 1 To 0 Step -1
            Try
                Dim elem = collectorList(i)
                If Not elem.IsValidObject Then Continue For
                Dim loc As LocationCurve = elem.Location
                If loc Is Nothing Then Continue For
                Dim locCurve As Curve = loc.Curve
                Dim pt1 As XYZ = locCurve.GetEndPoint(0)
                Dim pt2 As XYZ = locCurve.GetEndPoint(1)
                If Math.Abs(pt1.Z - pt2.Z) > 0.1 Then
                    result.Add(elem)
                End If
            Catch ex As Exception
            End Try
        Next
        Return result
    End Function

    Public Shared Function GetVerticalPipe(ByVal collectorList As List(Of MEPCurve)) As List(Of MEPCurve)
        Dim result = New List(Of MEPCurve)
        For i = collectorList.Count - 1 To 0 Step -1
            Try
                Dim elem = collectorList(i)
                If Not elem.IsValidObject Then Continue For
                Dim loc As LocationCurve = elem.Location
                If loc Is Nothing Then Continue For
                Dim locCurve As Curve = loc.Curve
                Dim pt1 As XYZ = locCurve.GetEndPoint(0)
                Dim pt2 As XYZ = locCurve.GetEndPoint(1)
                If Math.Abs(pt1.Z - pt2.Z) > 0.1 Then
                    result.Add(elem)
                End If
            Catch ex As Exception
            End Try
        Next
        Return result
    End Function

    Public Shared Function GetPipe() As List(Of MEPCurve)
        Dim collector = (New FilteredElementCollector(m_doc, m_doc.ActiveView.Id)).OfClass(GetType(Plumbing.Pipe)).OfCategory(BuiltInCategory.OST_PipeCurves)
        Dim collectorList = collector.ToList
        Dim result = New List(Of MEPCurve)
        For i = collectorList.Count - 1 To 0 Step -1
            Try
                Dim elem = collectorList(i)
                If Not elem.IsValidObject Then Continue For
                Dim loc As LocationCurve = elem.Location
                If loc Is Nothing Then Continue For
                Dim locCurve As Curve = loc.Curve
                Dim pt1 As XYZ = locCurve.GetEndPoint(0)
                Dim pt2 As XYZ = locCurve.GetEndPoint(1)
                If Math.Abs(pt1.Z - pt2.Z) < 0.1 Then
                    result.Add(elem)
                End If
            Catch ex As Exception
            End Try
        Next
        Return result
    End Function

    Public Shared Function GetPipe(ByVal collectorList As List(Of MEPCurve)) As List(Of MEPCurve)
        Dim result = New List(Of MEPCurve)
        For i = collectorList.Count - 1 To 0 Step -1
            Try
                Dim elem = collectorList(i)
                If Not elem.IsValidObject Then Continue For
                Dim loc As LocationCurve = elem.Location
                If loc Is Nothing Then Continue For
                Dim locCurve As Curve = loc.Curve
                Dim pt1 As XYZ = locCurve.GetEndPoint(0)
                Dim pt2 As XYZ = locCurve.GetEndPoint(1)
                If Math.Abs(pt1.Z - pt2.Z) < 0.1 Then
                    result.Add(elem)
                End If
            Catch ex As Exception
            End Try
        Next
        Return result
    End Function

    Public Shared Sub Reminder(ByVal message As String)
        Dim mainDial = New TaskDialog("提示 ")
        mainDial.MainContent = message & vbCrLf & "当前图纸可能导致构件无法识别 " & vbCrLf &
                   "建议处理方式：" & vbCrLf &
                   "1、用天正软件打开图纸→命令栏输入快捷键""txdc""→保存并重新链接CAD" & vbCrLf &
                   "2、用CAD软件打开图纸→新建dwg图形→将原CAD图纸复制到新建dwg图形中→保存并重新链接CAD" & vbCrLf &
                   "3、用CAD软件打开图纸→选择""另存为""2007及以下dwg格式→保存并重新链接CAD。"
        mainDial.AddCommandLink(TaskDialogCommandLinkId.CommandLink1, " 视频教程")
        Dim tResult As TaskDialogResult = mainDial.Show()
        If TaskDialogResult.CommandLink1 = tResult Then
            System.Diagnostics.Process.Start("https://ke.qq.com/course/3137262?taid=10451661184032494")
        End If
    End Sub

    Public Shared Sub DocumentChanged(ByVal send As Object, ByVal e As Autodesk.Revit.DB.Events.DocumentChangedEventArgs)
        If FuncIxreVik.RevitDwgClass.ImportElem Is Nothing Then Exit Sub
        Try
            Dim filename = FuncIxreVik.RevitDwgClass.GetImportCadPath(m_doc, FuncIxreVik.RevitDwgClass.ImportElem)
            If filename Is Nothing OrElse filename = "" Then
                FuncIxreVik.RevitDwgClass.ImportElem = Nothing
            End If
            If Not System.IO.File.Exists(filename) Then
                FuncIxreVik.RevitDwgClass.ImportElem = Nothing
            End If
        Catch ex As Exception
            FuncIxreVik.RevitDwgClass.ImportElem = Nothing
        End Try
    End Sub
End Class
