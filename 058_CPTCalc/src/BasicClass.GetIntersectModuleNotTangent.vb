' Measures, for a host solid and a set of planar faces, how much face area is covered by each of
' eight groups of intersecting elements, and returns the totals in square metres in a
' VolumeModuleInfo. Each group's elements are merged into one solid through
' Intersect.GetUnionSolid. The part of that union that overlaps the host is kept, and then the
' union is carved out of the host before the next group is handled. Groups are therefore processed
' in a fixed priority order, and volume shared by two groups is credited to the earlier one
' whenever the subtraction succeeds. For each host face, GetNeedDedctionFace supplies deduction
' faces per group, whose areas are summed and converted from square feet.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports System.Drawing
Imports CPTCalc.Calculate
Imports System.Math
Imports Autodesk.Revit.DB.Visual
Imports CADLib
Imports CADLib.RevitCADConvert.DrawModel
Imports System.Windows
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.ApplicationServices
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports CPTCalc.CArcTool
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports AdWindows
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Mono.Options
Imports Newtonsoft.Json.Linq
Imports RevitLib.Command
Imports CPTCalc.OendParameterSet
Imports SqlDB.DBOperator
Imports System.Net.Mail
Imports System.Data.SqlServerCe
Imports CPTCalc.FittingData
Imports CPTCalc.ListCenterSchHTypeQueryResult
Imports CPTCalc.ListCenterSchVTypeQueryResult
Imports CPTCalc.ListEndPort
Imports ProjectXmlAndImge
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.Devices
Imports NPOI.SS.Formula.Functions
Imports NPOI.HSSF.Extractor.OldExcelExtractor
Imports Func
Imports System.Data.SqlClient
Imports Func.Revit
Imports Autodesk.Revit.DB.Structure.StructuralType
Imports RevitGeometry
Imports ElevationLib
Imports Autodesk.Revit.DB.Plumbing
Imports System.Security.Cryptography
Imports NPOI
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports OfficeOpenXml
Imports OfficeOpenXml.Style
Imports CDO
Imports CPTModuleCalculate.CPTModuleCalculateFunction
Imports System.Linq
Imports System.Windows.Markup
Imports System.Xaml
Imports Autodesk.Revit.DB.ExternalService

Partial Public Class BasicClass
        Inherits BaseGraphy

    ''' <summary>
    ''' Each of the eight arguments is a 1-based VB Collection of Elements, and each one fills its
    ''' own field of the result. The first item of a collection is passed separately to
    ''' GetUnionSolid together with the whole collection.
    ''' </summary>
    Public Function GetIntersectModuleNotTangent(curSolid As Solid, curFaceArr As FaceArray, colInterZJ As Collection, colInterMTJ As Collection, colInterDLJC As Collection, colInterJSJ As Collection, colInterJCl As Collection, colInterTXJC As Collection, colInterDc As Collection, colInterZM As Collection) As VolumeModuleInfo
        Dim curInfo As New VolumeModuleInfo
        ' With no host solid or no faces there is nothing to measure, so a fresh, unfilled result
        ' is returned rather than Nothing.
        If curSolid Is Nothing OrElse curFaceArr Is Nothing OrElse curFaceArr.Size = 0 Then
            Return curInfo
        End If
        ' Boolean work is skipped only when all eight collections are Nothing or empty; a single
        ' non-empty group is enough to continue.
        If (colInterMTJ Is Nothing OrElse colInterMTJ.Count = 0) AndAlso (colInterDLJC Is Nothing OrElse colInterDLJC.Count = 0) AndAlso (colInterJSJ Is Nothing OrElse colInterJSJ.Count = 0) AndAlso (colInterJCl Is Nothing OrElse colInterJCl.Count = 0) AndAlso (colInterTXJC Is Nothing OrElse colInterTXJC.Count = 0) AndAlso (colInterDc Is Nothing OrElse colInterDc.Count = 0) AndAlso (colInterZM Is Nothing OrElse colInterZM.Count = 0) AndAlso (colInterZJ Is Nothing OrElse colInterZJ.Count = 0) Then
            Return curInfo
        End If
        ' tmpCurSolid is the shrinking remainder of the host. Each group below is intersected with
        ' it and then subtracted from it, so the order ZJ, MTJ, DLJC, JSJ, JCl, TXJC, Dc, ZM sets
        ' the priority. curSolid itself is never reassigned.
        Dim tmpCurSolid As Solid = curSolid
        ' Stays Nothing when the group is empty or its union fails, and that Nothing is later
        ' handed to GetNeedDedctionFace unchanged.
        Dim resultZJSolid As Solid = Nothing
        If colInterZJ IsNot Nothing AndAlso colInterZJ.Count > 0 Then
            Dim resultZJUnionSolid As Solid = Nothing
            ' Item(1) is the first item because VB Collection indexing starts at 1; the cast
            ' throws if that item is not an Element.
            resultZJUnionSolid = Intersect.GetUnionSolid(CType(colInterZJ.Item(1), Element), colInterZJ)
            If resultZJUnionSolid IsNot Nothing Then
                ' The overlap is taken before the subtraction, so it covers whatever part of the
                ' remainder this group occupies; ZJ is first, so it sees the full host.
                resultZJSolid = Intersect.GetIntersectSolid(tmpCurSolid, resultZJUnionSolid)
                Dim resultDifference As Solid = Nothing
                resultDifference = Intersect.GetDifferenceSolid(tmpCurSolid, resultZJUnionSolid)
                ' If no difference solid is produced, the remainder stays as it was, and later
                ' groups may overlap the same volume again.
                If resultDifference IsNot Nothing Then
                    tmpCurSolid = resultDifference
                End If
            End If
        End If
        Dim resultMtjSolid As Solid = Nothing
        If colInterMTJ IsNot Nothing AndAlso colInterMTJ.Count > 0 Then
            Dim resultMtjUnionSolid As Solid = Nothing
            resultMtjUnionSolid = Intersect.GetUnionSolid(CType(colInterMTJ.Item(1), Element), colInterMTJ)
            If resultMtjUnionSolid IsNot Nothing Then
                ' Same pattern as ZJ, but taken against the host with ZJ already removed.
                resultMtjSolid = Intersect.GetIntersectSolid(tmpCurSolid, resultMtjUnionSolid)
                Dim resultDifference As Solid = Nothing
                resultDifference = Intersect.GetDifferenceSolid(tmpCurSolid, resultMtjUnionSolid)
                If resultDifference IsNot Nothing Then
                    tmpCurSolid = resultDifference
                End If
            End If
        End If
        Dim resultDlctSolid As Solid = Nothing
        If colInterDLJC IsNot Nothing AndAlso colInterDLJC.Count > 0 Then
            Dim resultDlctUnionSolid As Solid = Nothing
            resultDlctUnionSolid = Intersect.GetUnionSolid(CType(colInterDLJC.Item(1), Element), colInterDLJC)
            If resultDlctUnionSolid IsNot Nothing Then
                ' Sees the host minus ZJ and MTJ.
                resultDlctSolid = Intersect.GetIntersectSolid(tmpCurSolid, resultDlctUnionSolid)
                Dim resultDifference As Solid = Nothing
                resultDifference = Intersect.GetDifferenceSolid(tmpCurSolid, resultDlctUnionSolid)
                If resultDifference IsNot Nothing Then
                    tmpCurSolid = resultDifference
                End If
            End If
        End If

        Dim resultJsjSolid As Solid = Nothing
        If colInterJSJ IsNot Nothing AndAlso colInterJSJ.Count > 0 Then
            Dim resultJsjUnionSolid As Solid = Nothing
            resultJsjUnionSolid = Intersect.GetUnionSolid(CType(colInterJSJ.Item(1), Element), colInterJSJ)
            If resultJsjUnionSolid IsNot Nothing Then
                ' Sees the host minus ZJ, MTJ and DLJC.
                resultJsjSolid = Intersect.GetIntersectSolid(tmpCurSolid, resultJsjUnionSolid)
                Dim resultDifference As Solid = Nothing
                resultDifference = Intersect.GetDifferenceSolid(tmpCurSolid, resultJsjUnionSolid)
                If resultDifference IsNot Nothing Then
                    tmpCurSolid = resultDifference
                End If
            End If
        End If
        Dim resultJclSolid As Solid = Nothing
        If colInterJCl IsNot Nothing AndAlso colInterJCl.Count > 0 Then
            Dim resultJClUnionSolid As Solid = Nothing
            resultJClUnionSolid = Intersect.GetUnionSolid(CType(colInterJCl.Item(1), Element), colInterJCl)
            If resultJClUnionSolid IsNot Nothing Then
                ' Sees the host minus the four groups handled above.
                resultJclSolid = Intersect.GetIntersectSolid(tmpCurSolid, resultJClUnionSolid)
                Dim resultDifference As Solid = Nothing
                resultDifference = Intersect.GetDifferenceSolid(tmpCurSolid, resultJClUnionSolid)
                If resultDifference IsNot Nothing Then
                    tmpCurSolid = resultDifference
                End If
            End If
        End If
        Dim resultTXJCSolid As Solid = Nothing
        If colInterTXJC IsNot Nothing AndAlso colInterTXJC.Count > 0 Then
            Dim resultTxjcUnionSolid As Solid = Nothing
            resultTxjcUnionSolid = Intersect.GetUnionSolid(CType(colInterTXJC.Item(1), Element), colInterTXJC)
            If resultTxjcUnionSolid IsNot Nothing Then
                ' Sees the host minus the five groups handled above.
                resultTXJCSolid = Intersect.GetIntersectSolid(tmpCurSolid, resultTxjcUnionSolid)
                Dim resultDifference As Solid = Nothing
                resultDifference = Intersect.GetDifferenceSolid(tmpCurSolid, resultTxjcUnionSolid)
                If resultDifference IsNot Nothing Then
                    tmpCurSolid = resultDifference
                End If
            End If
        End If

        Dim resultDcSolid As Solid = Nothing
        If colInterDc IsNot Nothing AndAlso colInterDc.Count > 0 Then
            Dim resultDcUnionSolid As Solid = Nothing
            resultDcUnionSolid = Intersect.GetUnionSolid(CType(colInterDc.Item(1), Element), colInterDc)
            If resultDcUnionSolid IsNot Nothing Then
                ' Sees the host minus the six groups handled above, and is the last group to
                ' shrink the remainder.
                resultDcSolid = Intersect.GetIntersectSolid(tmpCurSolid, resultDcUnionSolid)
                Dim resultDifference As Solid = Nothing
                resultDifference = Intersect.GetDifferenceSolid(tmpCurSolid, resultDcUnionSolid)
                If resultDifference IsNot Nothing Then
                    tmpCurSolid = resultDifference
                End If
            End If
        End If

        ' ZM is the final group, so it is only intersected; no difference is taken because no
        ' later group would use the remainder.
        Dim resultZMSolid As Solid = Nothing
        If colInterZM IsNot Nothing AndAlso colInterZM.Count > 0 Then
            Dim resultZMUnionSolid As Solid = Nothing
            resultZMUnionSolid = Intersect.GetUnionSolid(CType(colInterZM.Item(1), Element), colInterZM)
            If resultZMUnionSolid IsNot Nothing Then
                resultZMSolid = Intersect.GetIntersectSolid(tmpCurSolid, resultZMUnionSolid)
            End If
        End If

        ' Each face is cast to PlanarFace, so curFaceArr must hold only planar faces, since the
        ' cast has no fallback. For every face, all eight groups are checked in turn and their
        ' areas are added to running totals in curInfo.
        For Each tmpFace As Face In curFaceArr
            Dim zjArea As Double = 0
            ' The third argument is True for every group. A Nothing or empty return adds nothing
            ' to the total for this face.
            Dim curNeedDeductionFaceArrZJ As FaceArray = GetNeedDedctionFace(CType(tmpFace, PlanarFace), resultZJSolid, True)
            If curNeedDeductionFaceArrZJ IsNot Nothing AndAlso curNeedDeductionFaceArrZJ.Size > 0 Then
                For Each zjFace As Face In curNeedDeductionFaceArrZJ
                    zjArea = zjArea + zjFace.Area
                Next
                ' Face.Area is in Revit's internal square feet, and multiplying by 0.3048 twice
                ' gives square metres. For example, 10.7639 sq ft × 0.3048 × 0.3048 ≈ 1.0 m².
                ' Totals grow across all host faces.
                curInfo.interZJModule = curInfo.interZJModule + zjArea * 0.3048 * 0.3048
            End If
            ' Each per-group area starts again at zero for every host face. The next seven blocks
            ' repeat the same sum-and-convert steps, each against its own overlap solid.
            Dim curArea As Double = 0
            Dim curNeedDeductionFaceArr As FaceArray = GetNeedDedctionFace(CType(tmpFace, PlanarFace), resultMtjSolid, True)
            If curNeedDeductionFaceArr IsNot Nothing AndAlso curNeedDeductionFaceArr.Size > 0 Then
                For Each tmpOutFace As Face In curNeedDeductionFaceArr
                    curArea = curArea + tmpOutFace.Area
                Next
                curInfo.interMtjModule = curInfo.interMtjModule + curArea * 0.3048 * 0.3048
            End If
            Dim dlctArea As Double = 0
            ' resultDlctSolid excludes volume already claimed by ZJ and MTJ, so this total does
            ' not repeat their area when those subtractions succeeded.
            Dim dlctNeedDeductionFaceArr As FaceArray = GetNeedDedctionFace(CType(tmpFace, PlanarFace), resultDlctSolid, True)
            If dlctNeedDeductionFaceArr IsNot Nothing AndAlso dlctNeedDeductionFaceArr.Size > 0 Then
                For Each tmpFace1 As Face In dlctNeedDeductionFaceArr
                    dlctArea = dlctArea + tmpFace1.Area
                Next
                curInfo.interDlctModule = curInfo.interDlctModule + dlctArea * 0.3048 * 0.3048
            End If
            Dim jsjArea As Double = 0
            Dim jsjNeedDeductionFaceArr As FaceArray = GetNeedDedctionFace(CType(tmpFace, PlanarFace), resultJsjSolid, True)
            If jsjNeedDeductionFaceArr IsNot Nothing AndAlso jsjNeedDeductionFaceArr.Size > 0 Then
                For Each tmpFace2 As Face In jsjNeedDeductionFaceArr
                    jsjArea = jsjArea + tmpFace2.Area
                Next
                curInfo.interJsjModule = curInfo.interJsjModule + jsjArea * 0.3048 * 0.3048
            End If
            Dim jclArea As Double = 0
            Dim jclNeedDeductionFaceArr As FaceArray = GetNeedDedctionFace(CType(tmpFace, PlanarFace), resultJclSolid, True)
            If jclNeedDeductionFaceArr IsNot Nothing AndAlso jclNeedDeductionFaceArr.Size > 0 Then
                For Each tmpFace3 As Face In jclNeedDeductionFaceArr
                    jclArea = jclArea + tmpFace3.Area
                Next
                curInfo.interJCLModule = curInfo.interJCLModule + jclArea * 0.3048 * 0.3048
            End If
            Dim TxgcArea As Double = 0
            Dim TxgcNeedDeductionFaceArr As FaceArray = GetNeedDedctionFace(CType(tmpFace, PlanarFace), resultTXJCSolid, True)
            If TxgcNeedDeductionFaceArr IsNot Nothing AndAlso TxgcNeedDeductionFaceArr.Size > 0 Then
                For Each tmpFace4 As Face In TxgcNeedDeductionFaceArr
                    TxgcArea = TxgcArea + tmpFace4.Area
                Next
                curInfo.interTXJCModule = curInfo.interTXJCModule + TxgcArea * 0.3048 * 0.3048
            End If

            Dim dcArea As Double = 0
            ' resultDcSolid was taken after the first six groups were carved away.
            Dim dcNeedDeductionFaceArr As FaceArray = GetNeedDedctionFace(CType(tmpFace, PlanarFace), resultDcSolid, True)
            If dcNeedDeductionFaceArr IsNot Nothing AndAlso dcNeedDeductionFaceArr.Size > 0 Then
                For Each dcface As Face In dcNeedDeductionFaceArr
                    dcArea = dcArea + dcface.Area
                Next
                curInfo.interDcModule = curInfo.interDcModule + dcArea * 0.3048 * 0.3048
            End If
            Dim zmArea As Double = 0
            ' resultZMSolid was taken from the remainder left after all seven other groups, so the
            ' ZM area excludes volume they claimed.
            Dim zmNeedDeductionFaceArr As FaceArray = GetNeedDedctionFace(CType(tmpFace, PlanarFace), resultZMSolid, True)
            If zmNeedDeductionFaceArr IsNot Nothing AndAlso zmNeedDeductionFaceArr.Size > 0 Then
                For Each zmFace As Face In zmNeedDeductionFaceArr
                    zmArea = zmArea + zmFace.Area
                Next
                curInfo.interZMModule = curInfo.interZMModule + zmArea * 0.3048 * 0.3048
            End If
        Next
        ' Groups that were empty, or whose union or overlap could not be produced, leave their
        ' field as it was in the new VolumeModuleInfo.
        Return curInfo
    End Function

End Class
