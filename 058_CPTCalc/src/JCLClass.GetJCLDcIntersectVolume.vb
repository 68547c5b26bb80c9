' Measures how the solid of the current element (curEle) meets the elements around it, grouped by
' category. The results are intersection volumes, covered "module" areas per category on a set of
' faces, and a length taken from a solid's upward faces. Volumes and areas are written to
' VolumeModuleInfo fields, one field per category. Within each call, Boolean failures are gathered
' into one error collection and reported once through AddErrorInfo against curEle. The ids of
' elements that cover face areas are collected in the caller-owned col3DCheckId, so repeated calls
' add to the same set. GetSideModuleInfo then subtracts one area result from another, category by
' category.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports CSI = Autodesk.Revit.DB.Structure
Imports CS = CPTCalc.CalcSpatial
Imports CC = CPTCalc.CalcConnector
Imports CG = CPTCalc.CalcGeometry
Imports Elem = Autodesk.Revit.DB.Element
Imports CV = CPTCalc.ConstValue
Imports CT = CPTCalc.CalcTransform
Imports CP = CPTCalc.CalcParam
Imports DBSrvConn = CPTCalc.DBSrvConn

Partial Public Class JCLClass
    Inherits BasicClass

    ''' <summary>
    ''' Builds a new collection holding only the candidates whose host, as found by
    ''' GetComponentHost, exists and is a different element from host. Candidates with no host are
    ''' dropped, and so are candidates hosted by host itself.
    ''' </summary>
    Private Sub FilterDc(ByVal host As Element, ByVal colInterDc As Collection, ByRef colFilteredInterDc As Collection)
        If Not colInterDc Is Nothing Then
            ' The output is created only when the input exists; if colInterDc is Nothing, the
            ' ByRef argument keeps whatever value the caller passed in, which is Nothing in
            ' GetJCLDcIntersectModuleNotTangent.
            colFilteredInterDc = New Collection
            Dim dcHost As Element = Nothing
            For Each dc As Element In colInterDc
                dcHost = GetComponentHost(dc)
                If Not dcHost Is Nothing Then
                    ' Hosts are compared by integer id, so two different element references that
                    ' point at the same element still count as the same host.
                    If dcHost.Id.IntegerValue <> host.Id.IntegerValue Then
                        colFilteredInterDc.Add(dc)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns per-category module areas as the first result minus the second. When either argument
    ''' is Nothing, the other is returned as is, and that is the same object the caller passed, not
    ''' a copy. Only the module-area fields are subtracted; the other fields of the new result keep
    ''' their defaults.
    ''' </summary>
    Private Function GetSideModuleInfo(ByVal jclSideBottomModuleInfo As VolumeModuleInfo, ByVal jclBottomModuleInfo As VolumeModuleInfo)
        Dim sideModule As New VolumeModuleInfo
        If jclSideBottomModuleInfo Is Nothing Then
            Return jclBottomModuleInfo
        ElseIf jclBottomModuleInfo Is Nothing Then
            Return jclSideBottomModuleInfo
        Else
            ' Example: interZJModule of 12.5 in the side-bottom result and 4.0 in the bottom
            ' result gives 8.5. A negative value is kept without clamping.
            sideModule.interZJModule = jclSideBottomModuleInfo.interZJModule - jclBottomModuleInfo.interZJModule
            sideModule.interHJDModule = jclSideBottomModuleInfo.interHJDModule - jclBottomModuleInfo.interHJDModule
            sideModule.interMtjModule = jclSideBottomModuleInfo.interMtjModule - jclBottomModuleInfo.interMtjModule
            sideModule.interDlctModule = jclSideBottomModuleInfo.interDlctModule - jclBottomModuleInfo.interDlctModule
            sideModule.interZDModule = jclSideBottomModuleInfo.interZDModule - jclBottomModuleInfo.interZDModule
            sideModule.interPoleModule = jclSideBottomModuleInfo.interPoleModule - jclBottomModuleInfo.interPoleModule
            sideModule.interJsjModule = jclSideBottomModuleInfo.interJsjModule - jclBottomModuleInfo.interJsjModule
            sideModule.interJCLModule = jclSideBottomModuleInfo.interJCLModule - jclBottomModuleInfo.interJCLModule
            sideModule.interTXJCModule = jclSideBottomModuleInfo.interTXJCModule - jclBottomModuleInfo.interTXJCModule
            sideModule.interDGModule = jclSideBottomModuleInfo.interDGModule - jclBottomModuleInfo.interDGModule
            sideModule.interKJZModule = jclSideBottomModuleInfo.interKJZModule - jclBottomModuleInfo.interKJZModule
            sideModule.interQZModule = jclSideBottomModuleInfo.interQZModule - jclBottomModuleInfo.interQZModule
            sideModule.interGirderModule = jclSideBottomModuleInfo.interGirderModule - jclBottomModuleInfo.interGirderModule
            sideModule.interLLModule = jclSideBottomModuleInfo.interLLModule - jclBottomModuleInfo.interLLModule
            sideModule.interTQModule = jclSideBottomModuleInfo.interTQModule - jclBottomModuleInfo.interTQModule
            sideModule.interXJBModule = jclSideBottomModuleInfo.interXJBModule - jclBottomModuleInfo.interXJBModule
            sideModule.interDcModule = jclSideBottomModuleInfo.interDcModule - jclBottomModuleInfo.interDcModule
            sideModule.interZMModule = jclSideBottomModuleInfo.interZMModule - jclBottomModuleInfo.interZMModule
            Return sideModule
        End If
    End Function

    ''' <summary>
    ''' Adds up, for each of eight categories, the volume where that category's elements intersect
    ''' dcSolid. The DG, ZJ and remaining categories are left at their default values. All eight
    ''' calls share colErrorSolids and col3DCheckId, and the errors are reported once at the end.
    ''' </summary>
    Private Function GetJCLDcIntersectVolume(ByVal dcSolid As Solid, ByVal jclInterElem As JCLInterElem, ByRef col3DCheckId As Collection, ByVal CalcItem As String) As VolumeModuleInfo
        Dim jclModule As New VolumeModuleInfo
        If dcSolid Is Nothing Then
            ' With no solid there is nothing to intersect, so every field stays at its default and
            ' nothing is added to the error report.
            Return jclModule
        End If
        Dim totalInterDcSolid As Solid = dcSolid

        '''''目前暂时不计算JCL与DC的交集明细，只计算总的交集,如果规则有变化，再重新计算
        Dim colErrorSolids As New Collection
        ' GetIntersectVolume's value is divided by 1000 three times, that is by 10^9. For example,
        ' 2,500,000,000 becomes 2.5.
        jclModule.interMtjVol = Me.GetIntersectVolume(jclInterElem.colInterMtj, totalInterDcSolid, colErrorSolids, col3DCheckId, False) / 1000 / 1000 / 1000
        jclModule.interDlctVol = Me.GetIntersectVolume(jclInterElem.colInterDLJC, totalInterDcSolid, colErrorSolids, col3DCheckId, False) / 1000 / 1000 / 1000
        jclModule.interZDVol = Me.GetIntersectVolume(jclInterElem.colInterZD, totalInterDcSolid, colErrorSolids, col3DCheckId, False) / 1000 / 1000 / 1000

        jclModule.interJsjVol = Me.GetIntersectVolume(jclInterElem.colInterJSJ, totalInterDcSolid, colErrorSolids, col3DCheckId, False) / 1000 / 1000 / 1000
        jclModule.interPoleVol = Me.GetIntersectVolume(jclInterElem.colInterPole, totalInterDcSolid, colErrorSolids, col3DCheckId, False) / 1000 / 1000 / 1000
        jclModule.interJCLVol = Me.GetIntersectVolume(jclInterElem.colInterJCL, totalInterDcSolid, colErrorSolids, col3DCheckId, False) / 1000 / 1000 / 1000
        jclModule.interTXJCVol = Me.GetIntersectVolume(jclInterElem.colInterTXJC, totalInterDcSolid, colErrorSolids, col3DCheckId, False) / 1000 / 1000 / 1000

        jclModule.interDcVol = Me.GetIntersectVolume(jclInterElem.colInterDC, totalInterDcSolid, colErrorSolids, col3DCheckId, False) / 1000 / 1000 / 1000
        ' Reporting happens only after every category has run, so one call covers all failed
        ' solids. curEle is the element the errors are recorded against.
        Me.AddErrorInfo(curEle, colErrorSolids, CalcItem)
        Return jclModule
    End Function
    ''' <summary>
    ''' Computes how much of each face in dcModuleFaceArr is covered by each neighbouring category.
    ''' First, each category's elements are split against dcSolid into intersecting and remaining
    ''' solids. Planar faces are then turned into 2D area graphics and overlaid with those solids by
    ''' priority. Non-planar faces instead take areas from cached intersection solids through
    ''' GetNeedSubArea.
    ''' </summary>
    Private Function GetJCLDcIntersectModuleNotTangent(ByVal dcSolid As Solid, ByVal dcModuleFaceArr As FaceArray, ByVal jclInterElem As JCLInterElem, ByRef col3DCheckId As Collection, ByVal CalcItem As String) As VolumeModuleInfo
        Dim jclModule As New VolumeModuleInfo
        If dcSolid Is Nothing OrElse dcModuleFaceArr Is Nothing OrElse dcModuleFaceArr.Size = 0 Then
            Return jclModule
        End If
        '''过滤掉套管
        Dim colFilteredInterDC As Collection = Nothing
        ' DC candidates hosted by curEle itself are removed. Only the filtered collection is used
        ' for DC, both in the split below and in the non-planar pass.
        FilterDc(curEle, jclInterElem.colInterDC, colFilteredInterDC)

        Dim totalInterDcSolid As Solid = dcSolid
        Dim colError As New Collection
        Dim colErrorSolids As Collection = New Collection

        ' These two lists and zjSubAreaGraphyList are created empty and nothing in this method
        ' fills them. Whatever priority 1 and the ZJ sub-area step add therefore depends only on
        ' how the called methods treat empty lists.
        Dim zjBaseAreaGraphyList As List(Of CptLib.SolidInfo) = New List(Of CptLib.SolidInfo)
        Dim layerBaseAreaGraphyList As List(Of CptLib.SolidInfo) = New List(Of CptLib.SolidInfo)
        Dim zjSubAreaGraphyList As New List(Of CptLib.SolidInfo)

        Dim mtjDiffSolidList As New List(Of CptLib.SolidInfo)
        Dim mtjIntersectSolidList As New List(Of CptLib.SolidInfo)
        Dim mtjBaseAreaGraphyList As New List(Of CptLib.SolidInfo)
        ' Each category follows the same pattern: its elements are split into parts inside and
        ' outside totalInterDcSolid, and Boolean failures are added to the shared colErrorSolids.
        Me.GetInterAndDiffSolid(totalInterDcSolid, jclInterElem.colInterMtj, mtjDiffSolidList, mtjIntersectSolidList, colErrorSolids, False)

        Dim DLJCDiffSolidList As New List(Of CptLib.SolidInfo)
        Dim DLJCIntersectSolidList As New List(Of CptLib.SolidInfo)
        Dim DLJCBaseAreaGraphyList As New List(Of CptLib.SolidInfo)
        Me.GetInterAndDiffSolid(totalInterDcSolid, jclInterElem.colInterDLJC, DLJCDiffSolidList, DLJCIntersectSolidList, colErrorSolids, False)


        Dim ZDDiffSolidList As New List(Of CptLib.SolidInfo)
        Dim ZDIntersectSolidList As New List(Of CptLib.SolidInfo)
        Dim zdBaseAreaGraphyList As New List(Of CptLib.SolidInfo)
        Me.GetInterAndDiffSolid(totalInterDcSolid, jclInterElem.colInterZD, ZDDiffSolidList, ZDIntersectSolidList, colErrorSolids, False)

        Dim jsjDiffSolidList As New List(Of CptLib.SolidInfo)
        Dim jsjIntersectSolidList As New List(Of CptLib.SolidInfo)
        Dim jsjBaseAreaGraphyList As New List(Of CptLib.SolidInfo)
        Me.GetInterAndDiffSolid(totalInterDcSolid, jclInterElem.colInterJSJ, jsjDiffSolidList, jsjIntersectSolidList, colErrorSolids, False)

        Dim JCLDiffSolidList As New List(Of CptLib.SolidInfo)
        Dim JCLIntersectSolidList As New List(Of CptLib.SolidInfo)
        Dim JCLBaseAreaGraphyList As New List(Of CptLib.SolidInfo)
        Me.GetInterAndDiffSolid(totalInterDcSolid, jclInterElem.colInterJCL, JCLDiffSolidList, JCLIntersectSolidList, colErrorSolids, False)

        Dim TXJCDiffSolidList As New List(Of CptLib.SolidInfo)
        Dim TXJCIntersectSolidList As New List(Of CptLib.SolidInfo)
        Dim TXJCBaseAreaGraphyList As New List(Of CptLib.SolidInfo)
        Me.GetInterAndDiffSolid(totalInterDcSolid, jclInterElem.colInterTXJC, TXJCDiffSolidList, TXJCIntersectSolidList, colErrorSolids, False)

        Dim DGDiffSolidList As New List(Of CptLib.SolidInfo)
        Dim DGIntersectSolidList As New List(Of CptLib.SolidInfo)
        Dim DGBaseAreaGraphyList As New List(Of CptLib.SolidInfo)
        ' DG elements go through their own split routine, which, unlike the others, takes no
        ' trailing flag.
        Me.GetDGInterAndDiffSolid(totalInterDcSolid, jclInterElem.colInterDG, DGDiffSolidList, DGIntersectSolidList, colErrorSolids)

        Dim DCDiffSolidList As New List(Of CptLib.SolidInfo)
        Dim DCIntersectSolidList As New List(Of CptLib.SolidInfo)
        Dim DCBaseAreaGraphyList As New List(Of CptLib.SolidInfo)
        Me.GetInterAndDiffSolid(totalInterDcSolid, colFilteredInterDC, DCDiffSolidList, DCIntersectSolidList, colErrorSolids, False)

        Dim ZMDiffSolidList As New List(Of CptLib.SolidInfo)
        Dim ZMIntersectSolidList As New List(Of CptLib.SolidInfo)
        Dim ZMBaseAreaGraphyList As New List(Of CptLib.SolidInfo)
        Me.GetInterAndDiffSolid(totalInterDcSolid, jclInterElem.colInterZM, ZMDiffSolidList, ZMIntersectSolidList, colErrorSolids, False)
        Dim dcModuleLine1 As Line = Nothing
        Dim dcModuleLine2 As Line = Nothing
        Dim xAxis As XYZ = Nothing
        Dim yAxis As XYZ = Nothing
        Dim xyAxis As XYZ = Nothing
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        ' The reference name is passed by reference to GetRelativeCoordinate, which may change it.
        ' The value it holds afterwards is what gets stored in axisInfo.xyzRef.
        Dim refXYZiableName As String = "M2000"   '获取参照点

        Dim axisInfo As New MTJClass.AxisInformation
        ' Guards the non-planar branch, so the intersection solids are built once per call however
        ' many curved faces there are.
        Dim firstCal As Boolean = True
        If Not dcModuleFaceArr Is Nothing AndAlso dcModuleFaceArr.Size > 0 Then
            For Each subFace As Face In dcModuleFaceArr
                If TypeOf subFace Is PlanarFace Then
                    Dim needTenSF As Boolean = False
                    ' The normal is sampled at UV (0.5, 0.5). A Z component within PRECISION of +1
                    ' or -1 marks a horizontal face, either facing up or facing down.
                    If Math.Abs(subFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(subFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        needTenSF = True
                    End If
                    ' When no coordinate system can be built, the planar face adds nothing. The
                    ' axis values are copied into axisInfo under the field names shown, while xRef
                    ' and yRef stay at 0.
                    If CalcGeometry3D.GetRelativeCoordinate(subFace, dcModuleLine1, dcModuleLine2, xAxis, yAxis, xyAxis, refXYZiableName) Then
                        axisInfo.axisX = dcModuleLine1
                        axisInfo.axisY = dcModuleLine2
                        axisInfo.originPt = xAxis
                        axisInfo.vectorX = yAxis
                        axisInfo.vectorY = xyAxis
                        axisInfo.yRef = yRef
                        axisInfo.xRef = xRef
                        axisInfo.xyzRef = refXYZiableName
                        Dim graphyArr() As CptLib.GraphicsWithHole = Nothing

                        ' Horizontal faces are converted without the local axes; every other
                        ' planar face is projected into the axis frame from GetRelativeCoordinate.
                        If needTenSF Then
                            CT.TransformFaceToAreaGraphy(subFace, graphyArr)
                        Else
                            CT.TransformFaceToAreaGraphy(subFace, axisInfo, graphyArr)
                        End If

                        ''整个平面,需要计算各构件的面积图形
                        If Not graphyArr Is Nothing Then
                            For Each areaGraphy As CptLib.GraphicsWithHole In graphyArr
                                Dim jclVolumeList As List(Of CptLib.BasicOverObjClass1) = Nothing
                                ' Each call adds to jclVolumeList the overlay objects for one
                                ' category, tagged with priorities 1 to 10. The same numbers are
                                ' read back in the Select Case below to choose the field an area
                                ' belongs to.
                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, layerBaseAreaGraphyList, zjBaseAreaGraphyList, axisInfo, 1, jclVolumeList)  ''主体算法
                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, mtjIntersectSolidList, mtjDiffSolidList, axisInfo, 2, jclVolumeList)  ''主体算法
                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, DLJCIntersectSolidList, DLJCDiffSolidList, axisInfo, 3, jclVolumeList)  ''主体算法
                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, ZDIntersectSolidList, ZDDiffSolidList, axisInfo, 4, jclVolumeList)  ''主体算法
                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, jsjIntersectSolidList, jsjDiffSolidList, axisInfo, 5, jclVolumeList)  ''主体算法
                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, JCLIntersectSolidList, JCLDiffSolidList, axisInfo, 6, jclVolumeList)  ''主体算法
                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, TXJCIntersectSolidList, TXJCDiffSolidList, axisInfo, 7, jclVolumeList)  ''主体算法
                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, DGIntersectSolidList, DGDiffSolidList, axisInfo, 8, jclVolumeList)  ''主体算法

                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, DCIntersectSolidList, DCDiffSolidList, axisInfo, 9, jclVolumeList)  ''主体算法

                                Me.GetAreaGraphyParam(areaGraphy, subFace, needTenSF, ZMIntersectSolidList, ZMDiffSolidList, axisInfo, 10, jclVolumeList)  ''主体算法
                                ' If no category produced overlay objects for this graphic, the
                                ' graphic adds no area.
                                If Not jclVolumeList Is Nothing AndAlso jclVolumeList.Count <> 0 Then
                                    Dim subFaceAreaGraphy As New CptLib.BasicOverObjClass1
                                    ' The face graphic itself takes priority 0, so it does not
                                    ' match any case in the Select Case below.
                                    subFaceAreaGraphy.priority = 0
                                    subFaceAreaGraphy.obj = areaGraphy
                                    Dim moduleOverGraphyList As List(Of CptLib.BasicOverObjClass) = Nothing
                                    Me.GetModuleOverObj(subFaceAreaGraphy, jclVolumeList, moduleOverGraphyList)

                                    If Not moduleOverGraphyList Is Nothing AndAlso moduleOverGraphyList.Count <> 0 Then
                                        For Each moduleOverGraphy As CptLib.BasicOverObjClass In moduleOverGraphyList
                                            ' CalcArea is divided by 1000 twice. For example,
                                            ' 3,000,000 becomes 3.0.
                                            Dim area As Double = moduleOverGraphy.obj.CalcArea / 1000.0 / 1000.0
                                            ' Priorities 1 to 10 map one-to-one onto the order of
                                            ' the GetAreaGraphyParam calls above. Any other
                                            ' priority adds area to no field.
                                            Select Case moduleOverGraphy.priority
                                                Case 1
                                                    jclModule.interZJModule += area
                                                Case 2
                                                    jclModule.interMtjModule += area
                                                Case 3
                                                    jclModule.interDlctModule += area
                                                Case 4
                                                    jclModule.interZDModule += area
                                                Case 5
                                                    jclModule.interJsjModule += area
                                                Case 6
                                                    jclModule.interJCLModule += area
                                                Case 7
                                                    jclModule.interTXJCModule += area
                                                Case 8
                                                    jclModule.interDGModule += area
                                                Case 9
                                                    jclModule.interDcModule += area
                                                Case 10
                                                    jclModule.interZMModule += area
                                            End Select
                                            ' The key is the id's string form, so an element that
                                            ' covers several faces or graphics is recorded once
                                            ' only.
                                            If Not col3DCheckId.Contains(moduleOverGraphy.id.ToString) Then
                                                col3DCheckId.Add(moduleOverGraphy.id, moduleOverGraphy.id.ToString)
                                            End If

                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else

                    '''不是平面,因为只需要计算外皮的面积，不需要计算扣除的面积
                    ''不用计算交集
                    If firstCal Then
                        ' Whole intersections are taken here with no remainder, because only the
                        ' outer skin area of curved faces is counted. These lists replace the
                        ' empty ones created above.
                        mtjBaseAreaGraphyList = GetInterSolid(jclInterElem.colInterMtj, totalInterDcSolid, colErrorSolids, False)
                        DLJCBaseAreaGraphyList = GetInterSolid(jclInterElem.colInterDLJC, totalInterDcSolid, colErrorSolids, False)
                        zdBaseAreaGraphyList = GetInterSolid(jclInterElem.colInterZD, totalInterDcSolid, colErrorSolids, False)
                        jsjBaseAreaGraphyList = GetInterSolid(jclInterElem.colInterJSJ, totalInterDcSolid, colErrorSolids, False)
                        JCLBaseAreaGraphyList = GetInterSolid(jclInterElem.colInterJCL, totalInterDcSolid, colErrorSolids, False)
                        TXJCBaseAreaGraphyList = GetInterSolid(jclInterElem.colInterTXJC, totalInterDcSolid, colErrorSolids, False)
                        DGBaseAreaGraphyList = GetInterSolid(jclInterElem.colInterDG, totalInterDcSolid, colErrorSolids, False)
                        DCBaseAreaGraphyList = GetInterSolid(colFilteredInterDC, totalInterDcSolid, colErrorSolids, False)
                        ZMBaseAreaGraphyList = GetInterSolid(jclInterElem.colInterZM, totalInterDcSolid, colErrorSolids, False)

                        firstCal = False
                    End If
                    '''需要减柱墙、梁板基础面积
                    jclModule.interZJModule += GetNeedSubArea(subFace, zjSubAreaGraphyList, True)
                    ' Each curved face adds, per category, the area that GetNeedSubArea finds for
                    ' it. The results are accumulated over all non-planar faces.
                    jclModule.interMtjModule += GetNeedSubArea(subFace, mtjBaseAreaGraphyList, True)
                    jclModule.interDlctModule += GetNeedSubArea(subFace, DLJCBaseAreaGraphyList, True)
                    jclModule.interZDModule += GetNeedSubArea(subFace, zdBaseAreaGraphyList, True)
                    jclModule.interJsjModule += GetNeedSubArea(subFace, jsjBaseAreaGraphyList, True)
                    jclModule.interJCLModule += GetNeedSubArea(subFace, JCLBaseAreaGraphyList, True)
                    jclModule.interTXJCModule += GetNeedSubArea(subFace, TXJCBaseAreaGraphyList, True)

                    jclModule.interDGModule += GetNeedSubArea(subFace, DGBaseAreaGraphyList, True)
                    jclModule.interDcModule += GetNeedSubArea(subFace, DCBaseAreaGraphyList, True)
                    jclModule.interZMModule += GetNeedSubArea(subFace, ZMBaseAreaGraphyList, True)
                End If
            Next
        End If
        ' Failures from the splits and from the cached intersections are reported together, once
        ' per call.
        Me.AddErrorInfo(curEle, colErrorSolids, CalcItem)
        Return jclModule
    End Function

    ''' <summary>
    ''' Returns the union of the given elements' solids, with the first element passed as the base.
    ''' An empty or missing collection gives Nothing.
    ''' </summary>
    Private Function GetJCLZMSolid(ByVal colCurZmElem As Collection) As Solid
        If colCurZmElem Is Nothing OrElse colCurZmElem.Count = 0 Then
            Return Nothing
        End If

        ' A VB Collection is 1-based, so index 1 is the first element.
        Dim zm As Element = colCurZmElem(1)
        Dim solidZM As Solid = Intersect.GetUnionSolid(zm, colCurZmElem)
        Return solidZM
    End Function

    ''' <summary>
    ''' Measures the element along its location curve, using one upward-facing planar face of the
    ''' solid. Straight elements average the face's edges that run parallel to the line. Arc
    ''' elements average all arc edges on the face. The result is converted from feet to metres.
    ''' </summary>
    Private Function GetJCLLength(ByVal jcl As Element, ByVal solid As Solid) As Double
        If solid Is Nothing Then
            Return 0
        End If

        ' Elements placed by a point or anything other than a curve give 0. So does a curve that
        ' is neither a Line nor an Arc.
        If Not TypeOf jcl.Location Is LocationCurve Then
            Return 0
        End If

        Dim length As Double = 0
        Dim num As Integer = 0
        Dim pFace As PlanarFace = Nothing
        If TypeOf (DirectCast(jcl.Location, LocationCurve).Curve) Is Line Then

            Dim line As Line = DirectCast(DirectCast(jcl.Location, LocationCurve).Curve, Line)
            For Each curFace As Face In solid.Faces
                If TypeOf curFace Is PlanarFace Then
                    Dim curPlanarFace As PlanarFace = DirectCast(curFace, PlanarFace)
                    ' A normal Z below PRECISION skips vertical and downward faces, so only faces
                    ' tilted upward are considered. Among those, the first in solid.Faces order
                    ' that passes the next test is used.
                    If curPlanarFace.FaceNormal.Z < PRECISION Then Continue For
                    ' A normal perpendicular to the line direction means the face runs along the
                    ' element, for example its top face.
                    If Math.Abs(curPlanarFace.FaceNormal.DotProduct(line.Direction)) < PRECISION Then
                        pFace = curPlanarFace
                        Exit For
                    End If

                End If
            Next
            If pFace Is Nothing Then
                Return 0
            End If

            For Each loop_ As EdgeArray In pFace.EdgeLoops
                For Each edge As Edge In loop_
                    If TypeOf edge.AsCurve Is Line Then
                        Dim pLine As Line = TryCast(edge.AsCurve, Line)
                        ' AngleTo returns a value between 0 and pi, so these two tests accept
                        ' edges running in the same or the opposite direction as the line.
                        If Math.Abs(pLine.Direction.AngleTo(line.Direction)) < PRECISION OrElse Math.Abs(pLine.Direction.AngleTo(line.Direction) - Math.PI) < PRECISION Then
                            length = length + pLine.Length
                            num = num + 1
                        End If
                    End If
                Next
            Next

        ElseIf TypeOf (DirectCast(jcl.Location, LocationCurve).Curve) Is Arc Then
            Dim arc As Arc = DirectCast(DirectCast(jcl.Location, LocationCurve).Curve, Arc)
            ' The chord from end to start stands in for the arc's direction. The chosen face must
            ' have a normal perpendicular to this chord.
            Dim normalAngle As XYZ = arc.GetEndPoint(0) - arc.GetEndPoint(1)
            For Each curFace As Face In solid.Faces
                If TypeOf curFace Is PlanarFace Then
                    Dim curPlanarFace As PlanarFace = DirectCast(curFace, PlanarFace)
                    If curPlanarFace.FaceNormal.Z < PRECISION Then Continue For
                    If Math.Abs(curPlanarFace.FaceNormal.DotProduct(normalAngle)) < PRECISION Then
                        pFace = curPlanarFace
                        Exit For
                    End If

                End If
            Next
            If pFace Is Nothing Then
                Return 0
            End If

            ' Every arc edge in every loop of the face is counted, so inner and outer arcs are
            ' averaged. For example, 9 ft and 11 ft give 10 ft.
            For Each loop_ As EdgeArray In pFace.EdgeLoops
                For Each edge As Edge In loop_
                    If TypeOf edge.AsCurve Is Arc Then
                        length = length + edge.AsCurve.Length
                        num = num + 1
                    End If
                Next
            Next
        End If

        ' Length grows only when num grows, so a non-zero length guarantees num is not zero. When
        ' no edge matched, the result stays 0.
        If length <> 0 Then
            length = length / num
        End If
        ' Lengths are in feet, and multiplying by 0.3048 gives metres. For example, two 10 ft top
        ' edges average to 10 ft, which returns 3.048.
        Return length * 0.3048
    End Function
End Class
