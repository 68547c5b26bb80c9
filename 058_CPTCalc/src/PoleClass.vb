' Computes the volume of a rectangular pole element in a Revit model, with deductions for
' neighbouring elements. CalcKJZrectVol reads which deduction kinds apply from a rule list. It
' gathers the matching elements from collections held by the class, then takes one of two paths: a
' per-kind overlap breakdown when a gathered kind produces candidates, or a wall, board and
' overhang based deduction otherwise. Both paths write a readable formula and a numeric result in
' cubic metres into the caller's CalcResult. The result is then passed on to build the deduction
' check content.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports WinForms = System.Windows.Forms
Imports AdWindows = Autodesk.Windows
Imports ComponentLib
Imports RevitLib.Command
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports Func.BasicFun
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports Microsoft.Office.Interop
Imports System.Collections.Generic
Imports System.Deployment.Application
Imports System.Windows
Imports CadLib.CadToolsFun
Imports CadLib.LineDraw
Imports ComponentLib.Text
Imports Func
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Data.SqlClient
Imports SqlDB.ExecSql
Imports CadLib.DimensionStyle
Imports CadLib.Block
Imports ComponentLib.Common2D
Imports ProjectXmlAndImge.ProjectXmlAndImgeCommon
Imports Autodesk.Revit.UI.Events
Imports RevitCXConversionLib.CXDesignCommon
Imports Autodesk.Revit.DB.Architecture
Imports GraphicsMathLib.MathCommon
Imports CadLib.HatchCommon
Imports System.IO.Ports
Imports ComponentLib.Text2D
Imports Autodesk.Revit.Exceptions
Imports BaseControlLib.Dialog.DialogCommon
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.Creation
Imports AdWindows.ComponentManager
Imports Autodesk.Revit.ApplicationServices
Imports RevitCXConversionLib.CXConversionCommon
Imports RevitLib.Common
Imports RevitLib.GetElementByPoint
Imports System.Text.RegularExpressions.Regex
Imports Microsoft.Office.Interop.Word
Imports System.Security.Principal
Imports RevitGeometryLib.GeometryCommon
Imports ComponentLib.DocPro
Imports System.ComponentModel.Design
Imports System.Collections.Concurrent

Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Shared, so every PoleClass instance reads and writes the same value; it starts at 101.
    ''' </summary>
    Public Shared MFno As Integer = 101    '模型编号
    Dim strAreaType As String       '区域类型  标面积，缓屋面，陡屋面
    Dim downHeight As Integer
    Dim zcUpHeightQD As Integer
    Dim zcHeightQD As Integer
    Dim ang As Double
    Dim templeteRemark, templeteRemarkQD, volRemark As String
    Dim Slanted, TopFlat As Boolean
    Dim SlantedPoleWidth, SlantedPoleHeight, SlantedPoleRadius, SlantedPolePerimeter, SlantedPoleArea As Double

    ''' <summary>
    ''' Element collections grouped by kind; of these, only colKQPole1 is read in this file, as the
    ''' deduction set for the FFBQ rule.
    ''' </summary>
    Dim colZM1, colZM2, colPole, colKPole, colKPole1, colKPole2, colQPole, colQPole1, colQPole2, colGPole, colKQPole, colKQPole1, colKQPole2 As Collection
    Dim colQTPole, colPole1, colPole2, colWall As Collection
    Dim colQwall, colLB, colQFGCT, colLJY, colStairsLanding, colGl As Collection
    ''' <summary>
    ''' colXG supplies the candidates tested against the element when the rule list contains the XG
    ''' entry.
    ''' </summary>
    Dim colYD, colXG As Collection                              '20220223增加
    Dim colRFQPole As List(Of PoleInfo)                         '超高空区域中含【腰带】【方柱】【圆柱】【墙】
    ''' <summary>
    ''' Typed lists, unlike the Collection fields; inside CalcKJZrectVol the name colRFQGirder is
    ''' hidden by a local Collection, so that method never touches this field.
    ''' </summary>
    Dim colRFQGirder As List(Of GirderInfo)                         '超高空区域中含【梁】（梁的拱不用计算）
    Dim isPoleAmountByHeight As Boolean = False     '按高度佳计算混凝土标号
    ''' <summary>
    ''' When True, CalcKJZrectVol always takes the per-kind overlap path, whatever the rule list
    ''' produced.
    ''' </summary>
    Dim isGenericModel As Boolean = False             '常规模型
    ''' <summary>
    ''' When True, the XG rule alone sends CalcKJZrectVol down the overlap path, even if no XG
    ''' elements intersect.
    ''' </summary>
    Dim isNotStanderXG As Boolean = False               '不规则的悬高定义编辑方式

    ''' <summary>
    ''' 考虑的元素有（结构柱，墙，【腰带】梁）
    ''' </summary>
    Private Sub CalcKJZrectVol(ByVal elem As Element, ByVal cursolid As Solid, ByVal xVal As Double, ByVal yVal As Double, ByVal arrRule As ArrayList, ByVal curXGAreaObj As CadLib.GraphicsBlock, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Holds, per deduction kind, the elements that may be subtracted; only the kinds named in
        ' arrRule are filled, and the object is then handed to the volume helpers.
        Dim interElem As New PoleVolInterElem
        Dim curXGObj As CadLib.GraphicsBlock = Nothing
        ' Assigning Nothing to a Double gives 0, so without an overhang object the cross-section
        ' is not reduced.
        Dim xgArea As Double = Nothing                                                '截面的横截面积
        ' Chooses between the two calculation paths below; it is set only by kinds whose
        ' collection turns out non-empty, plus XG in the non-standard mode.
        Dim isInterElem As Boolean = False
        Dim hasXGItem As Boolean = False
        ' Local list passed through the volume helpers and on to GetDedectionsCheckContent; it
        ' shadows the class field of the same name.
        Dim colRFQGirder As New Collection
        '获取相交的元素
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(myProp.ZM) Then
                ' Keeps the part of colZM that FilterIntersectElement returns for elem; the same
                ' pattern repeats for each geometric kind below, each with its own source
                ' collection.
                interElem.colInterZM = FilterIntersectElement(elem, colZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    isInterElem = True
                End If

            End If

            If arrRule.Contains(myProp.ZD) Then
                interElem.colInterZD = FilterIntersectElement(elem, colZD, True)
                If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                    isInterElem = True
                End If

            End If

            If arrRule.Contains(myProp.Mtj) Then
                interElem.colInterMTJ = FilterIntersectElement(elem, colMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    isInterElem = True
                End If

            End If

            ' Either the DLJC or the DJJC rule pulls from the same colDLJC source, so both rules
            ' fill one deduction bucket.
            If arrRule.Contains(myProp.DLJC) OrElse arrRule.Contains(myProp.DJJC) Then
                interElem.colInterDLJC = FilterIntersectElement(elem, colDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    isInterElem = True
                End If

            End If

            If arrRule.Contains(myProp.JXJ) Then
                interElem.colInterJSJ = FilterIntersectElement(elem, colJsj, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    isInterElem = True
                End If

            End If

            If arrRule.Contains(myProp.JCL) Then
                interElem.colInterJCL = FilterIntersectElement(elem, colJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    isInterElem = True
                End If

            End If

            ' TXJC and ZJJC likewise share colTxjc as their single source.
            If arrRule.Contains(myProp.TXJC) OrElse arrRule.Contains(myProp.ZJJC) Then
                interElem.colInterTXJC = FilterIntersectElement(elem, colTxjc, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    isInterElem = True
                End If

            End If

            If arrRule.Contains(myProp.SBJC) Then
                interElem.colInterSBJC = FilterIntersectElement(elem, colSbjc, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    isInterElem = True
                End If

            End If

            ' The board, FFBQ, YZZ, YZL, YZQ, YZNEQ and YZB sources are assigned whole and never
            ' set isInterElem on their own; they are used by whichever path the other kinds
            ' select.
            If arrRule.Contains(myProp.FFBHB) Then
                interElem.colInterBoard = colFloor
            End If

            ' Records that the overhang rule is active for GetPoleSubVol and keeps the overhang
            ' area object for the fallback path.
            If arrRule.Contains(myProp.XG) Then                                         '20220308增加 悬高字段
                hasXGItem = True
                curXGObj = curXGAreaObj
                interElem.colInterXG = FilterIntersectElement(elem, colXG, True)
                If isNotStanderXG OrElse (interElem.colInterXG IsNot Nothing AndAlso interElem.colInterXG.Count > 0) Then   '20220712修改
                    isInterElem = True
                End If

            End If


            If arrRule.Contains(myProp.FFBQ) Then
                interElem.colInterPole = colKQPole1
            End If



            If arrRule.Contains(myProp.YZZ) Then
                interElem.colInterYZZ = colYZZ
            End If

            If arrRule.Contains(myProp.YZL) Then
                interElem.colInterYZL = colYZL
            End If

            If arrRule.Contains(myProp.YZQ) Then
                ' Both the YZQ and the YZNEQ rule go through CopyCollection into the same
                ' colInterYZQ field.
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If

            If arrRule.Contains(myProp.YZNEQ) Then
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If

            If arrRule.Contains(myProp.YZB) Then
                interElem.colInterYZB = colYZB
            End If

            ' YZYTB, YZKTB and YZLT switch to the overlap path as soon as their source collection
            ' holds anything, with no geometric filter against elem.
            If arrRule.Contains(myProp.YZYTB) Then
                interElem.colInterYZYTB = colYZYTB
                If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                    isInterElem = True
                End If

            End If

            If arrRule.Contains(myProp.YZKTB) Then
                interElem.colInterYZKTB = colYZKTB
                If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                    isInterElem = True
                End If

            End If
            If arrRule.Contains(myProp.YZLT) Then
                interElem.colInterYZLT = colYZLT
                If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                    isInterElem = True
                End If
            End If

        End If

        ' Overlap path: the gross box volume minus the sum of every per-kind overlap volume that
        ' GetPoleSubVol returns.
        If isInterElem OrElse isGenericModel Then
            Dim voliteminfo As PoleVolInfo = GetPoleSubVol(cursolid, hasXGItem, interElem, colRFQGirder, countItem)
            ' Inputs are in millimetres, so lengths are divided by 1000 and volumes by 1000 three
            ' times, to show metres and cubic metres; a new deduction kind has to be added to this
            ' string and to the sum on the next line together.
            calcResult.formula = myProp.fmvolDeduFormula & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*" & CTDbl(height / 1000) & "-(" & CTDbl(voliteminfo.InterYZZVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterYZLVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterYZQVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterYZNEQVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterYZBVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterYZYTBVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterYZKTBVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterYZLTVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterXGVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterMTJVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterDLJCVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterZDVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterJSJVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterJCLVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterTXJCVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterSBJCVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterZMVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterPoleVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterTWallVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterGirderVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterRFQGirderVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterBoardVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterMCDVol / 1000 / 1000 / 1000) & "+" & CTDbl(voliteminfo.InterQLVol / 1000 / 1000 / 1000)
            ' Example: x 400, y 500, height 3000 and a total overlap of 12,000,000 give 0.6 -
            ' 0.012 = 0.588 cubic metres.
            calcResult.result = (xVal * yVal * height / 1000 / 1000 / 1000) - (voliteminfo.InterYZZVol + voliteminfo.InterYZLVol + voliteminfo.InterYZQVol + voliteminfo.InterYZNEQVol + voliteminfo.InterYZBVol + voliteminfo.InterYZYTBVol + voliteminfo.InterYZKTBVol + voliteminfo.InterYZLTVol + voliteminfo.InterXGVol + voliteminfo.InterMTJVol + voliteminfo.InterDLJCVol + voliteminfo.InterZDVol + voliteminfo.InterJSJVol + voliteminfo.InterJCLVol + voliteminfo.InterTXJCVol + voliteminfo.InterSBJCVol + voliteminfo.InterZMVol + voliteminfo.InterPoleVol + voliteminfo.InterTWallVol + voliteminfo.InterGirderVol + voliteminfo.InterBoardVol + voliteminfo.InterMCDVol + voliteminfo.InterRFQGirderVol + voliteminfo.InterQLVol) / 1000 / 1000 / 1000
        Else
            ' Fallback path: if the XG rule set an overhang object, it is wrapped with upheight,
            ' downHeight and the element id, then passed to both helpers as an overlap object.
            Dim overObjList As New List(Of CptLib.OverObjClass)
            If curXGObj IsNot Nothing Then
                Dim overObj As CptLib.OverObjClass = New CptLib.OverObjClass With {.obj = curXGObj, .upHeight = upheight, .downHeight = downHeight, .id = elem.Id.IntegerValue}
                overObjList.Add(overObj)
                ' This overhang cross-section area is taken off x*y in the result below.
                xgArea = curXGObj.CalcArea

            End If
            Dim zmVol As Double = 0
            Dim pzVol As Double = 0
            Dim pole1Vol As Double = 0
            Dim rfqGirderVol As Double = 0
            Dim qlVol As Double = 0
            Dim girderVol As Double = 0
            Dim dvcount As Boolean = False
            ' The zero-initialised volumes are read back after this call, so GetPoleWallVolume
            ' supplies the beam, pole, wall and girder deductions used below.
            GetPoleWallVolume(elem, CurGraphy, interElem.colInterYZZ, interElem.colInterYZL, interElem.colInterYZQ, interElem.colInterPole, interElem.colInterTWall, dvcount, Nothing, overObjList, zmVol, pzVol, pole1Vol, girderVol, Nothing, colRFQGirder, qlVol, interElem.colInterYZB, rfqGirderVol)
            Dim boardArea As Double = 0
            ' The returned value is subtracted from height below, so it acts as a length in
            ' millimetres rather than as a volume.
            Dim boardVol As Double = GetPoleBoardAverPly(elem, CurGraphy, interElem.colInterBoard, Nothing, Nothing, overObjList, False, PubModule.CGCondition, boardArea, Nothing, Nothing, Nothing, colRFQGirder)
            calcResult.formula = myProp.fmvolDeduFormula & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & myProp.fmvolReplaceSection & CTDbl(xgArea / 1000 / 1000) & myProp.fmvolRepeatSection & CTDbl(height / 1000) & myProp.fmvolMinusSection & CTDbl(boardVol / 1000) & myProp.fmvolMainSection & CTDbl(zmVol / 1000 / 1000 / 1000) & myProp.fmvolMZSection & CTDbl(pzVol / 1000 / 1000 / 1000) & myProp.fmvolBBSection & CTDbl(pole1Vol / 1000 / 1000 / 1000) & myProp.fmvolQLSection & CTDbl(rfqGirderVol / 1000 / 1000 / 1000) & myProp.fmvolBJZSection & CTDbl(qlVol / 1000 / 1000 / 1000) & myProp.fmvolRFQBJZSection & CTDbl(girderVol / 1000 / 1000 / 1000)
            ' Example: x 400, y 500, no overhang, height 3000, board 120 and no other deductions
            ' give 200,000 * 2,880 / 1e9 = 0.576 cubic metres.
            calcResult.result = ((xVal * yVal - xgArea) * (height - boardVol) - girderVol - zmVol - pzVol - qlVol - pole1Vol - rfqGirderVol) / 1000 / 1000 / 1000
        End If
        ' Runs on both paths, after formula and result are set, with the local girder list and the
        ' same countItem.
        GetDedectionsCheckContent(elem, colRFQGirder, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
