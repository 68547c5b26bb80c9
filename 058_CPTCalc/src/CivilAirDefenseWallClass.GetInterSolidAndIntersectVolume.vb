' Measures how a girder's or wall's solid overlaps neighbouring elements and offset solids so the
' overlapping volumes can be deducted. The Get*Solid routines split each neighbour into its
' overlap with a given solid and the remainder, and put them in caller-supplied collections. The
' volume functions take the remaining solid ByRef and subtract each overlapping neighbour from it
' before moving on, so a region shared by two neighbours is counted only once.
' GetPolygonGirderIntersectVol sums these volumes per category into a GirderVolInfo. Geometry
' failures set isError, and usually log the element to colErrorCpt, instead of stopping the loop.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.UI.Selection
Imports CadLib.CADCommon
Imports CadLib.CADOperate
Imports CadLib.Command
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib.LayerObjectClass
Imports CPTCalc.CalcAreaClass
Imports CPTCalc.CalcDoorWindowWallClass
Imports CPTCalc.SymbolGraphy.DigSymbolsClass
Imports CPTCalc.PubOperateSymbolClass
Imports CPTCalc.CalcTransform
Imports CPTCalc.CalcGeometry3D
Imports CPTCalc.CalcLogClass
Imports CPTCalc.Intersect
Imports CPTCalc.CalcArchitectureClass

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy


#Region "合并GetInterWallSolid"
    ''' <summary>
    ''' 获取与墙的交集的三维solid,得到扣减构件的体积与墙体积的差值
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="GriderMidLine"></param>
    ''' <param name="width"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="colInterSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <remarks></remarks>
    Public Sub GetInterWallSolid(ByVal curSolid As Solid, _
                    ByVal GriderMidLine As CadLib.GraphicsBlock, ByVal width As Double, _
                    ByVal isDedParallel1 As Boolean, _
                    ByVal isDedParallel2 As Boolean, _
                    ByVal isDedParallel3 As Boolean, _
                    ByVal isDedUnparallel As Boolean, _
                    ByVal colInterElem As Collection, _
                    ByRef colInterSolid As List(Of SolidInfo), _
                    ByRef colSolid As List(Of SolidInfo), _
                    ByRef colErrorCpt As Collection, _
                    Optional ByRef isError As Boolean = False)
        ' With no candidate elements the output lists and isError are left exactly as the caller
        ' passed them.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Return

        For Each curEle As Element In colInterElem
            '获取墙中线 墙体与幕墙的体积都要算
            Dim lineObj As CadLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(curEle)
            If lineObj Is Nothing Then
                Continue For
            End If

            Dim blnParallel As Boolean = False
            Dim blnAddSameIds As Boolean = False
            ' When the wall runs parallel to the girder, the first set flag among isDedParallel1,
            ' isDedParallel2 and isDedParallel3 decides, and with none set the wall is skipped. A
            ' non-parallel wall is used only when isDedUnparallel is set.
            If IsParallelObj(GriderMidLine, lineObj) Then
                If isDedParallel1 Then
                    blnParallel = True
                    blnAddSameIds = True
                ElseIf isDedParallel2 Then
                    blnParallel = True
                    Dim ply As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)
                    ' Under isDedParallel2 the wall is still processed and its remainder still
                    ' reaches colSolid, but its overlap joins colInterSolid only if IsAnGirder
                    ' accepts the wall ply and girder width.
                    If BaseGraphy.IsAnGirder(lineObj, ply, GriderMidLine, width) Then
                        blnAddSameIds = True
                    End If
                ElseIf isDedParallel3 Then
                    blnParallel = True
                    blnAddSameIds = True
                Else
                    Continue For
                End If
            Else
                If Not isDedUnparallel Then
                    Continue For
                End If
                blnParallel = True
                blnAddSameIds = True
            End If


            '获取交集的三维实体
            Dim solids As Solid() = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
            ' An element without solids adds nothing to either list.
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For

            ' The element's solids are merged first so that each element needs one intersection
            ' and one difference.
            Dim interSolid As Solid = Intersect.GetUnionSolid(solids)
            Dim interrSolidAll As Solid = Nothing '与solid的相交部分

            Try
                ' If this throws, the element is logged and interrSolidAll stays Nothing, so it
                ' takes the no-overlap path below.
                interrSolidAll = Intersect.GetIntersectSolidNotTry(curSolid, interSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curEle, colErrorCpt)
                isError = True
            End Try
            '如果没有相交部分，则相交体积为0
            If interrSolidAll Is Nothing Then
                ' Both a true miss and a failed intersection land here, and the whole merged
                ' element solid is kept as its remainder.
                colSolid.Add(New SolidInfo(curEle.Id.IntegerValue, interSolid))
                Continue For
            End If

            If blnParallel Then
                ' The overlap is stored under the element's integer id so callers can match it
                ' with the remainder entry added to colSolid.
                If blnAddSameIds Then colInterSolid.Add(New SolidInfo(curEle.Id.IntegerValue, interrSolidAll))
            End If

            Try
                ' The remainder is the element minus the cutting solid.
                Dim diffSolid As Solid = GetDifferenceSolidNotTry(interSolid, curSolid)
                If diffSolid IsNot Nothing Then
                    colSolid.Add(New SolidInfo(curEle.Id.IntegerValue, diffSolid))
                End If
            Catch ex As Exception
                Try
                    ' Retry by subtracting only the overlap piece, which describes the same region
                    ' but gives the Boolean operation different input.
                    Dim diffSolid As Solid = GetDifferenceSolidNotTry(interSolid, interrSolidAll)
                    If diffSolid IsNot Nothing Then
                        colSolid.Add(New SolidInfo(curEle.Id.IntegerValue, diffSolid))
                    End If
                Catch ex1 As Exception
                    ' The element is logged only when both subtraction attempts throw.
                    CalcLogClass.CptSubErrorlog(curEle, colErrorCpt)
                    isError = True
                End Try
            End Try
        Next
    End Sub
#End Region


#Region "获取与LFQ偏置体的交集的三维solid,得到扣减构件的体积与墙体积的差值"
    ''' <summary>
    ''' 获取与LFQ偏置体的交集的三维solid,得到扣减构件的体积与墙体积的差值
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterLFQpole"></param>
    ''' <param name="colInterSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <param name="isError"></param>
    ''' <remarks></remarks>
    Public Sub GetInterSolidLFQPole(ByVal curSolid As Solid, _
                ByVal colInterLFQpole As Collection, ByRef colInterSolid As Collection, ByRef colSolid As Collection, _
                ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        ' Empty or missing input leaves both output collections unchanged.
        If colInterLFQpole Is Nothing OrElse colInterLFQpole.Count = 0 Then Return

        For Each pci As PoleCalcInfo In colInterLFQpole
            Dim lfqSolid As Solid = pci.solid
            Dim interSolid As Solid = Nothing
            Try
                ' A failed intersection only sets isError; nothing is written to colErrorCpt here.
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, lfqSolid)
            Catch ex As Exception
                isError = True
            End Try
            If interSolid IsNot Nothing Then
                colInterSolid.Add(interSolid)
            End If

            ' The whole offset pole solid is always added to colSolid, not its remainder, whether
            ' it overlapped curSolid or not.
            colSolid.Add(lfqSolid)
        Next
    End Sub
#End Region

#Region "获取与LFQ偏置体的交集的三维solid,得到扣减构件的体积与墙体积的差值"
    ''' <summary>
    ''' 获取与LFQ偏置体的交集的三维solid,得到扣减构件的体积与墙体积的差值
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterLFQGirder"></param>
    ''' <param name="colInterSolid"></param>
    ''' <param name="colDiffSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <param name="isError"></param>
    ''' <remarks></remarks>
    Public Sub GetInterSolidLFQGirder(ByVal curSolid As Solid, _
                ByVal colInterLFQGirder As Collection, ByRef colInterSolid As Collection, ByRef colDiffSolid As Collection, _
                ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        ' Same early exit as the pole variant: nothing is added for empty input.
        If colInterLFQGirder Is Nothing OrElse colInterLFQGirder.Count = 0 Then Return

        For Each gci As GirderCalcInfo In colInterLFQGirder
            Dim lfqSolid As Solid = gci.solid
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, lfqSolid)
            Catch ex As Exception
                isError = True
                Continue For
            End Try
            ' A failed intersection sets isError and skips this offset solid. With no overlap, the
            ' whole offset solid goes to colDiffSolid.
            If interSolid IsNot Nothing Then
                colInterSolid.Add(interSolid)
            Else
                colDiffSolid.Add(lfqSolid)
                Continue For
            End If
            ' The remainder is the offset solid outside curSolid. If subtracting curSolid throws,
            ' the overlap already found is subtracted instead.
            Try
                '相减实体
                Dim DiffLfqSolid As Solid = Intersect.GetDifferenceSolidNotTry(lfqSolid, curSolid)
                If Not DiffLfqSolid Is Nothing Then
                    colDiffSolid.Add(DiffLfqSolid)
                End If
            Catch ex As Exception
                Try
                    Dim DiffLfqSolid As Solid = Intersect.GetDifferenceSolidNotTry(lfqSolid, interSolid)
                    If Not DiffLfqSolid Is Nothing Then
                        colDiffSolid.Add(DiffLfqSolid)
                    End If
                Catch ex1 As Exception
                    ' When both attempts fail, no remainder is recorded for this offset solid and
                    ' colErrorCpt is not touched.
                    isError = True
                End Try
            End Try

        Next
    End Sub
#End Region

#Region "根据在其它类体计算后的排除剩余solid获取与LFQ偏置体的交集的三维solid"
    ''' <summary>
    ''' Carves offset girder solids out of the remaining solid one at a time. Each overlap is
    ''' returned and the shrunken remainder is handed back through diffSolid.
    ''' </summary>
    Public Function GetInterSolidRFQGirder(ByVal colInterLFQGirder As Collection, _
                ByRef diffSolid As Solid, _
                ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        Dim colInterSolid As List(Of SolidInfo) = Nothing
        ' Returns Nothing rather than an empty list when there is nothing to cut or no remainder
        ' to cut from.
        If colInterLFQGirder Is Nothing OrElse colInterLFQGirder.Count = 0 OrElse diffSolid Is Nothing Then Return Nothing
        colInterSolid = New List(Of SolidInfo)  '累加计算的相交体积
        For Each GirderInfo As GirderCalcInfo In colInterLFQGirder
            Dim lfqSolid As Solid = GirderInfo.solid
            Try
                Dim interSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, lfqSolid)
                If interSolid Is Nothing Then Continue For
                ' diffSolid shrinks after each hit. If two offset solids share a region, the
                ' second finds that region already gone, so it is reported only once.
                Dim curDiffSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, lfqSolid)
                diffSolid = curDiffSolid
                ' Overlaps are tagged with id 0 because they come from offset solids, not model
                ' elements.
                colInterSolid.Add(New SolidInfo(0, interSolid))
            Catch ex As Exception
                ' If the difference throws after a successful intersection, the overlap is not
                ' added and diffSolid keeps its previous value.
                isError = True
            End Try
            ' The offset solid held by the GirderCalcInfo is disposed here, so the caller cannot
            ' use it again afterwards.
            lfqSolid.Dispose()
        Next
        Return colInterSolid
    End Function
#End Region

#Region "根据在其它类体计算后的排除剩余solid获取与LFQ偏置体的交集的三维solid"
    ''' <summary>
    ''' Same carving as GetInterSolidRFQGirder, applied to offset pole solids.
    ''' </summary>
    Public Function GetInterSolidRFQPole(ByVal colInterLFQGirder As Collection, _
                ByRef diffSolid As Solid, _
                ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        Dim colInterSolid As List(Of SolidInfo) = Nothing
        If colInterLFQGirder Is Nothing OrElse colInterLFQGirder.Count = 0 OrElse diffSolid Is Nothing Then Return Nothing
        colInterSolid = New List(Of SolidInfo)  '累加计算的相交体积
        For Each GirderInfo As PoleCalcInfo In colInterLFQGirder
            Dim lfqSolid As Solid = GirderInfo.solid
            Try
                Dim interSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, lfqSolid)
                If interSolid Is Nothing Then Continue For
                Dim curDiffSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, lfqSolid)
                diffSolid = curDiffSolid
                colInterSolid.Add(New SolidInfo(0, interSolid))
            Catch ex As Exception
                isError = True
            End Try
            lfqSolid.Dispose()
        Next
        Return colInterSolid
    End Function
#End Region

#Region "获取梁类体与有多相交截面的构件的相交实体的相交体积(条形基础及以上） 已把计算出的构件与梁的交集体中把构件本身计入再去和梁求交集，来计算梁的体积"
    ''' <summary>
    ''' 获取梁类体与有多相交截面的构件的相交实体的相交体积(条形基础及以上） 
    ''' </summary>
    ''' <param name="girderinfo"></param>
    ''' <param name="girderInterElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPolygonGirderIntersectVol(ByVal girderinfo As GirderCalcInfo, _
                    ByVal girderInterElem As GirderVolInterELem, _
                    ByVal isDedParallel1 As Boolean, _
                    ByVal isDedParallel2 As Boolean, _
                    ByVal isDedUnparallel As Boolean, _
                     ByRef col3DCheckId As Collection, _
                     ByVal calcItem As String) As GirderVolInfo

        ' girderSolid is a local reference. The calls below that take it ByRef replace it with the
        ' girder minus what they deducted, so later categories see the reduced solid.
        Dim volInfo As New GirderVolInfo
        Dim girderSolid As Solid = girderinfo.solid
        ' Errors from every category go into this one collection and are reported together at the
        ' end.
        Dim colErrorCpt As Collection = New Collection
        '2.0计算梁的净体积与构件体积的相交体积
        volInfo.interXGVol += GetIntersectVolume(girderInterElem.colInterXG, girderSolid, colErrorCpt, col3DCheckId)

        volInfo.interMTJVol += GetIntersectVolume(girderInterElem.colInterMTJ, girderSolid, colErrorCpt, col3DCheckId)
        volInfo.interDLJCVol += GetIntersectVolume(girderInterElem.colInterDLJC, girderSolid, colErrorCpt, col3DCheckId)
        volInfo.interJSJVol += GetIntersectVolume(girderInterElem.colInterJSJ, girderSolid, colErrorCpt, col3DCheckId)

        volInfo.interJCLVol += GetIntersectVolume(girderInterElem.colInterJCL, girderSolid, colErrorCpt, col3DCheckId)
        volInfo.interTXJCVol += GetIntersectVolume(girderInterElem.colInterTXJC, girderSolid, colErrorCpt, col3DCheckId)
        volInfo.interSBJCVol += GetIntersectVolume(girderInterElem.colInterSBJC, girderSolid, colErrorCpt, col3DCheckId)
        volInfo.interZMVol += GetIntersectVolume(girderInterElem.colInterZM, girderSolid, colErrorCpt, col3DCheckId)
        volInfo.interPoleVol += GetIntersectVolume(girderInterElem.colInterPole, girderSolid, colErrorCpt, col3DCheckId)

        '做LFQ柱相交的数据处理
        volInfo.interPoleVol += GetIntersectVolumeLFQPole(girderInterElem.colInterRFQPole, girderSolid, colErrorCpt, col3DCheckId)

        ' GetIntersectVolumeLFQPole above receives girderSolid ByRef, so from this point it no
        ' longer includes the offset pole solids that overlapped the girder.
        volInfo.interHJDVol += GetIntersectVolume(girderInterElem.colInterHJD, girderSolid, colErrorCpt, col3DCheckId)

        ' Wall deduction uses the girder's own midline and width to decide which walls count (see
        ' the parallel rules in GirGetIntersectTWallVolume).
        volInfo.interTWallVol += GirGetIntersectTWallVolume(girderinfo.lineObj, girderinfo.width, girderInterElem.colInterTWall, _
                                                isDedParallel1, isDedParallel2, isDedUnparallel, girderSolid, colErrorCpt, col3DCheckId)

        ' Girder-against-girder overlap is deducted only for a sub-girder, using its
        ' colInterGirder1 list.
        If girderinfo.isSubGirder Then volInfo.interGirderVol += GetIntersectVolume(girderinfo.colInterGirder1, girderSolid, colErrorCpt, col3DCheckId)

        volInfo.interBoardVol += GetIntersectVolume(girderInterElem.colInterBoard, girderSolid, colErrorCpt, col3DCheckId)
        '避免构件还有其它多个截面需要相减，故后期进行处理
        volInfo.interTYTGVol += GetIntersectVolume(girderInterElem.colInterTYTG, girderSolid, colErrorCpt, col3DCheckId)

        ' All geometry failures gathered above are reported once, tagged with calcItem.
        AddErrorInfo(curEle, colErrorCpt, calcItem)

        Return volInfo
    End Function
#End Region

#Region "获取与墙的交集体积多个墙只要求交一次"
    ''' <summary>
    ''' '计算梁的净体积与出防墙多个墙只要求交一次体积
    ''' </summary>
    ''' <param name="GriderMidLine"></param>
    ''' <param name="width"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="diffSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <param name="isError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GirGetIntersectTWallVolume(ByVal GriderMidLine As CadLib.GraphicsBlock, ByVal width As Double, _
    ByVal colInterElem As Collection, _
    ByVal isDedParallel1 As Boolean, _
    ByVal isDedParallel2 As Boolean, _
    ByVal isDedUnparallel As Boolean, _
    ByRef diffSolid As Solid, _
    ByRef colErrorCpt As Collection, _
    ByRef col3DCheckId As Collection, _
    Optional ByRef isError As Boolean = False) As Double

        ' Returns 0 without touching diffSolid when there are no walls or no remaining solid.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0.0R
        Dim diffVol As Double = 0.0R
        For Each curEle As Element In colInterElem
            ' The wall ply from the type data is used both in the width test and in IsAnGirder.
            Dim ply As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)
            Dim lineObj As CadLib.GraphicsBlock = Nothing

            lineObj = BaseGraphy.GetWallMidlineObj(curEle)
            If lineObj Is Nothing Then
                Continue For
            End If
            If IsParallelObj(GriderMidLine, lineObj) Then
                If isDedParallel1 Then
                    ' Under isDedParallel1 a parallel wall is deducted only when the girder width
                    ' is larger than the wall ply. For example, width 300 against ply 300 skips
                    ' the wall.
                    If width <= ply Then
                        Continue For
                    End If
                ElseIf isDedParallel2 Then
                    If Not BaseGraphy.IsAnGirder(lineObj, ply, GriderMidLine, width) Then
                        Continue For
                    End If
                Else
                    ' A parallel wall is skipped when neither isDedParallel1 nor isDedParallel2 is
                    ' set; isDedUnparallel alone admits only non-parallel walls.
                    Continue For
                End If
            Else
                If Not isDedUnparallel Then
                    Continue For
                End If
            End If

            Try
                ' Any exception from reading or merging the wall geometry is caught below and
                ' logged against this wall.
                Dim interSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
                Dim diffeSolidInter As Solid = GetIntersectSolidNotTry(diffSolid, interSolid)
                If Not diffeSolidInter Is Nothing Then
                    ' The difference is computed before the volume is added. If it throws, this
                    ' wall contributes no volume and diffSolid is unchanged.
                    Dim curDiffSolid As Solid = GetDifferenceSolidNotTry(diffSolid, interSolid)
                    ' Revit solid volume is in cubic feet and 304.8 mm is one foot, so 0.5 ft³
                    ' becomes 0.5 × 304.8³ ≈ 14,158,423 mm³.
                    diffVol += diffeSolidInter.Volume * (304.8) * (304.8) * (304.8)
                    ' Later walls intersect only what remains, so a region where two walls overlap
                    ' inside the girder is deducted once.
                    diffSolid = curDiffSolid
                    '返回构件清单
                    If col3DCheckId IsNot Nothing AndAlso Not col3DCheckId.Contains(CStr(curEle.Id.IntegerValue)) Then
                        col3DCheckId.Add(curEle.Id.IntegerValue, curEle.Id.IntegerValue.ToString)
                    End If
                End If
            Catch ex As Exception
                ' Only the failing wall is logged; the loop continues with the remaining solid as
                ' it stood.
                CalcLogClass.CptSubErrorlog(curEle, colErrorCpt)
                isError = True
            End Try
        Next
        Return diffVol
    End Function
#End Region

#Region "获取与LFQPole的交集的相交体积,多个墙只要求交一次体积"
    '/// <summary>
    '/// 获取与LFQ偏置体的交集体积,多个墙只要求交一次体积
    '/// </summary>
    '/// <param name="colInterElem"></param>
    '/// <param name="diffSolid"></param>
    '/// <param name="colErrorCpt"></param>
    '/// <param name="isError"></param>
    '/// <returns></returns>
    '/// <remarks></remarks>
    Public Function GetIntersectVolumeLFQPole(ByVal colInterElem As Collection, _
                                        ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, _
                                        ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        ' Zero is returned and diffSolid is kept when there are no offset poles or no remaining
        ' solid.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0.0R
        Dim diffVol As Double = 0.0R
        For Each pci As PoleCalcInfo In colInterElem
            Try
                Dim lfqSolid As Solid = pci.solid
                ' Each offset pole is tested against the current remainder, not the original
                ' solid.
                Dim curInterSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, lfqSolid)
                If curInterSolid IsNot Nothing Then
                    Dim curDiffSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, lfqSolid)
                    ' The overlap volume is converted from cubic feet to cubic millimetres, as in
                    ' the wall version.
                    diffVol += curInterSolid.Volume * (304.8) * (304.8) * (304.8)
                    diffSolid = curDiffSolid
                End If
            Catch ex As Exception
                ' Failures set isError only. They are neither logged to colErrorCpt nor recorded
                ' in col3DCheckId.
                isError = True
            End Try
        Next
        Return diffVol
    End Function
#End Region

#Region "获取首层地面板的相交部分的二维面及相交源id"
    ''' <summary>
    ''' 获取首层地面板的相交部分的二维面及相交源id
    ''' </summary>
    ''' <param name="colCrossTYTG"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTYTGParam(ByVal colCrossTYTG As Collection) As Collection
        ' Returns Nothing for empty input. Otherwise it returns a collection, which is empty when
        ' no upward faces are found.
        If colCrossTYTG Is Nothing OrElse colCrossTYTG.Count = 0 Then Return Nothing

        Dim colSourObj As New Collection
        For Each curEle As Element In colCrossTYTG
            Dim solids As Solid() = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
            ' An element without solids is skipped; faces collected for the other elements are kept.
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For

            ' Merged so that faces and the bounding box describe the element as one body.
            Dim curSolid As Solid = Intersect.GetUnionSolid(solids)

            Dim bound As BoundingBoxXYZ = curSolid.GetBoundingBox
            ' BoundingBoxXYZ.Min is in the box's own coordinates, so the transform origin's Z is
            ' added to get the model bottom, then converted from feet to millimetres.
            Dim zHeight As Double = (bound.Min.Z + bound.Transform.Origin.Z) * 304.8
            Dim curFaces As FaceArray = curSolid.Faces
            For Each curFace As Face In curFaces
                If TypeOf curFace Is PlanarFace Then
                    ' A planar face has a single normal, so sampling it at (0.5, 0.5) is enough.
                    Dim vec As XYZ = curFace.ComputeNormal(New UV(0.5, 0.5))
                    ' Keeps faces pointing nearly straight up. A normal Z of 0.95 passes, while
                    ' 0.85 or a downward face fails.
                    If Math.Abs(vec.Z - 1) < 0.1 Then
                        Dim groFace As GraphicsBlock = TransformFaceToAreaGraphy1(curFace)
                        If groFace IsNot Nothing Then
                            Dim ovj As New OverObjClass
                            ovj.id = curEle.Id.IntegerValue
                            ovj.obj = groFace
                            ' Every face from these elements gets the same fixed priority of 5.
                            ovj.priority = 5
                            ' The face's own height and the element's bottom are both stored in
                            ' whole millimetres. CInt rounds, so 1234.5 becomes 1234.
                            ovj.upHeight = CInt((CType(curFace, PlanarFace)).Origin.Z * 304.8)
                            ovj.downHeight = CInt(zHeight)
                            colSourObj.Add(ovj)
                        End If
                    End If

                End If
            Next
        Next
        Return colSourObj
    End Function
#End Region

End Class
