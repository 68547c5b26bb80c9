' Computes two quantities for an element: the net poured volume of intersecting sinking regions
' hosted by it, and the summed area of board holes above a size threshold. The volume path takes
' each region's solid and converts its volume from cubic feet to cubic millimetres. It then
' subtracts the region's overlaps with several element collections held by the class and reports
' cubic metres, both as a running total and as a readable formula. The area path turns each hole
' edge collection into a graphics block and sums the blocks whose area exceeds the threshold.
Imports CADLib
Imports System.Windows
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.UI
Imports System.Security.Cryptography
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.ComponentClass
Imports CptRegionClass
Imports GraphicsMathLib.CalcGeometry3D
Imports GraphicsMathLib.CalcGeometry2D
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Architecture
Imports GraphicsMathLib
Imports RoomClassLib
Imports HVACClass
Imports Graphics2DLib.Graphics2D

Partial Public Class MTJClass
    Inherits BasicClass

    ''' <summary>
    ''' Both ByRef outputs accumulate: vol is added to and formula is extended, so callers supply
    ''' starting values; neither changes when the collection is empty.
    ''' </summary>
    Private Sub GetMTJSinkingHJDVolume(mtj As Autodesk.Revit.DB.Element, colInterHJD As Collection, ByRef formula As String, ByRef vol As Double)

        If colInterHJD Is Nothing OrElse colInterHJD.Count = 0 Then
            Return
        End If
        Dim dbHJD As New DBHJDClass
        For Each hjdElem As Autodesk.Revit.DB.Element In colInterHJD
            If TypeOf hjdElem Is FilledRegion Then
                Continue For
            End If

            Dim Host As Autodesk.Revit.DB.Element = GetComponentHost(hjdElem)
            Dim slHJD As Solid = CalcGeometry3D.ExtraSolid(hjdElem)
            Dim collGB1 As New Collection
            Dim collGB2 As New Collection
            Dim MTJVolBeforeDic, mtjiVol, txjcVol, dljcVol, jclVol, jsjVol, zdVol As Double
            mtjiVol = 0
            txjcVol = 0
            dljcVol = 0
            jclVol = 0
            jsjVol = 0
            zdVol = 0

            GetIntersectVolume(curEle, slHJD, collGB1, collGB2)
            ' Revit reports solid volume in cubic feet; multiplying by 304.8³ gives mm³, so 1 ft³
            ' becomes about 28,316,847 mm³, or 0.0283 m³ after the later division by 1000³.
            MTJVolBeforeDic = slHJD.Volume * 304.8 * 304.8 * 304.8
            ' Each overlap is treated as mm³ and divided by 1000³ so it shares the m³ scale used
            ' in pourVol.
            mtjiVol += GetIntersectVolume(colMtj, slHJD, collGB1, collGB2) / 1000 / 1000 / 1000
            txjcVol += GetIntersectVolume(colTXJC, slHJD, collGB1, collGB2) / 1000 / 1000 / 1000
            dljcVol += GetIntersectVolume(colDLJC, slHJD, collGB1, collGB2) / 1000 / 1000 / 1000
            jclVol += GetIntersectVolume(colJCL, slHJD, collGB1, collGB2) / 1000 / 1000 / 1000
            zdVol += GetIntersectVolume(colZD, slHJD, collGB1, collGB2) / 1000 / 1000 / 1000
            jsjVol += GetIntersectVolume(colJSJ, slHJD, collGB1, collGB2) / 1000 / 1000 / 1000

            ' Only regions whose host is the given element contribute; overlaps are still computed
            ' for other regions but then dropped.
            If Host IsNot Nothing AndAlso Host.Id.IntegerValue = mtj.Id.IntegerValue Then
                Dim pourVol As Double = MTJVolBeforeDic / 1000 / 1000 / 1000 - mtjiVol - txjcVol - dljcVol - jclVol - zdVol - jsjVol
                vol += pourVol

                ' Entries are joined with the ideographic comma, giving for example 1.2、0.5.
                If formula <> "" Then
                    formula += "、"
                End If
                formula += CTDbl(pourVol)
            End If

        Next

        ' The joined list is wrapped once at the end, for example (1.2、0.5)m³.
        If formula <> "" Then formula = "(" & formula & ")m³"
    End Sub


    Public Function GetMTJVolumeHoleArea(doc As Autodesk.Revit.DB.Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Autodesk.Revit.DB.Element, condition As Double) As Double
        Dim collHoleGB As Collection = BoardClass.GetBoardEdgeColl(doc, app, elem)
        Dim HoleAreaSumDic As Double = 0
        If collHoleGB IsNot Nothing Then
            For Each collGB2 As Collection In collHoleGB

                Dim GB1 As GraphicsBlock = Nothing
                GetGraphyByObjCol(collGB2, GB1)
                If GB1 Is Nothing Then
                    Continue For
                End If
                Dim HoleAreaDic As Double = GB1.CalcArea
                ' condition is scaled by 1000², so a threshold of 0.3 becomes 300,000 in block
                ' area units; a 600 by 600 hole of 360,000 counts.
                If HoleAreaDic > condition * 1000 * 1000 Then

                    HoleAreaSumDic += GB1.CalcArea
                End If
            Next
        End If

        ' Returns 0 when no edge collection is found or no hole passes the threshold.
        Return HoleAreaSumDic
    End Function


End Class
