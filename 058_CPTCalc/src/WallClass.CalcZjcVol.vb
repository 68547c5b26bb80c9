' Computes one wall decoration quantity as a volume and writes a readable formula and a numeric
' result into the caller's CalcResult. Rule codes in arrRule choose which column and wall
' collections take part. These are merged and passed to the pole-length, sub-length, girder-board
' and stair-landing helpers, which also fill a shared exclusion collection. Column and DLJC
' intersection volumes are then deducted, with the formula picked by the shape of CurGraphy and,
' for family instances, by whether the section matches the element's girder size.
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports CPTCalc.PubModule
Imports CPTCalc.RegionLib


Partial Public Class WallClass
    Inherits BaoWenDecorateBase
#Region "成员变量声明"
    '定义墙的几何构件，装修部分涉及到的几何构件
#End Region

#Region "墙的装修量"
    ''' <summary>
    ''' Every volume is divided by 1000 three times and every length once when written out, so a vol
    ''' of 2,000,000,000 appears as 2.
    ''' </summary>
    Private Sub CalcZjcVol(ByVal vol As Double, ByVal baseLen As Double, ByVal arrRule As ArrayList, _
                           ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim tmpColl1 As Collection = Nothing
        Dim tmpColl2 As Collection = Nothing
        Dim tmpColl3 As Collection = Nothing
        Dim tmpColl4 As Collection = Nothing
        Dim tmpColl5 As Collection = Nothing
        Dim tmpColl6 As Collection = Nothing
        Dim tmpColl7 As Collection = Nothing
        Dim tmpColl8 As Collection = Nothing
        Dim tmpColl9 As Collection = Nothing
        Dim tmpColl10 As Collection = Nothing
        Dim tmpColl11 As Collection = Nothing
        ' Only colInterDLJC is filled here, and only under the BkgMR93 or Bkg11 rules. Under any
        ' other rules, the holder reaches GetQQIntersectVolume without that collection being set
        ' here.
        Dim m_EleInter As New WallInterElem()
        '先将成员变量的几何构件集合放进临时集合方便操作
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ruleKPole) Then
                tmpColl1 = colKPole
            End If
            If arrRule.Contains(ruleQPole) Then
                tmpColl2 = colQPole
            End If
            If arrRule.Contains(ruleGPole) Then
                tmpColl5 = colGPole
            End If
            '将各种柱体放在一起
            AddTwoCollection(tmpColl1, tmpColl2, tmpColl3)
            AddTwoCollection(tmpColl3, tmpColl5, tmpColl4)

            If arrRule.Contains(ruleTwall) Then
                tmpColl6 = colTwall
            End If

            If arrRule.Contains(ruleQwall) Then
                tmpColl7 = colQwall
            End If

            If arrRule.Contains(ruleBkgMR93) OrElse arrRule.Contains(ruleBkg11) Then
                m_EleInter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not m_EleInter.colInterDLJC Is Nothing AndAlso m_EleInter.colInterDLJC.Count > 0 Then
                End If
            End If

            ' T and Q walls are combined into tmpColl8, which CalcSubLen reads.
            AddTwoCollection(tmpColl6, tmpColl7, tmpColl8)
        End If

        Dim curPolyPole As Double = 0
        Dim subPloyInfo() As CadLib.GraphicsBlock = Nothing    '窗台板的多段线集合
        Dim pubPloyInfo As Collection = Nothing '返回公共的集合
        Dim subPloyPole As New Collection
        Dim tmpCollSub As New Collection
        Dim lstDLJCAndZjc As New Collection '挂板、窗台板打自己的底砂的时候，如果下面有吊顶则不打自己的，只打吊顶的底砂，这里放吊顶和柱交的集合用于排除

        ' The variables passed after ply start empty or zero and are read by later calls.
        ' subPloyPole feeds CalcGZZMYCVol, subPloyInfo and pubPloyInfo feed CalcSubLen and the
        ' merge, and tmpCollSub feeds the stair-landing call.
        Dim vertMullionLen As Double = CalcPoleLen(tmpColl4, CurGraphy, ply, False, subPloyInfo, curPolyPole, pubPloyInfo, _
                                                   subPloyPole, tmpCollSub, lstDLJCAndZjc)
        ' The CalcGZZMYCVol volume is added onto curPolyPole, which only the column-section
        ' formula deducts.
        curPolyPole += CalcGZZMYCVol(subPloyPole, False, tmpColl10, tmpColl9, lstDLJCAndZjc)
        '获取所有竖料相交体积
        Dim interVertVol As Double = GetIntersectZJCPoleVol(tmpColl4)
        Dim tmpCollXX As Collection = Nothing
        Dim subLinLen As Double = CalcSubLen(tmpColl8, CurGraphy, subPloyInfo, tmpCollXX, lstDLJCAndZjc)
        Dim colPubAll As Collection = Nothing
        AddTwoCollection(pubPloyInfo, tmpCollXX, colPubAll)
        GetWallOverGirderBoardPlyByEntity(curEle, False, False, 1, False, _
                                          tmpColl9, tmpColl10, colPubAll, colPubAll, lstDLJCAndZjc, "")
        Dim dblZjcVol As Double = 0
        ' dblZjcVol starts at 0 and is read afterwards only by the column-section formula.
        GetWallOverStairsLanding(curEle, False, Nothing, tmpColl11, tmpCollSub, colPubAll, colPubAll, dblZjcVol, lstDLJCAndZjc)

        '计算和吊顶的相交体积
        Dim objInterVolCal As WallVolInfo = GetQQIntersectVolume(CalcGeometry3D.GetSolid(curEle, Autodesk.Revit.DB.ViewDetailLevel.Medium), m_EleInter, _
                                                                 lstDLJCAndZjc, False, countItem)
        ' For shapes other than arcs and polylines, the intersection volumes are subtracted from
        ' vol directly. For example, vol 3e9 with interVertVol 0.5e9 and interDLJCVol 0.5e9 gives
        ' a result of 2.
        If Not TypeOf (CurGraphy) Is CadLib.ArcBlock AndAlso Not TypeOf (CurGraphy) Is CadLib.PolyLineBlock Then
            calcResult.formula = strZjcMJ & CTDbl(vol / 1000 / 1000 / 1000) & strZYGTYBZJC & CTDbl(interVertVol / 1000 / 1000 / 1000) _
                                 & strZyghpdTYBZJC & CTDbl(objInterVolCal.interDLJCVol / 1000 / 1000 / 1000)
            calcResult.result = (vol - interVertVol - objInterVolCal.interDLJCVol) / 1000 / 1000 / 1000

        Else
            ' For arcs and polylines, the section area is vol divided by the path length. For
            ' example, 600,000,000 over a length of 3000 gives 200,000, which is later multiplied
            ' by baseLen in place of vol.
            Dim tmpArea As Double = vol / CurGraphy.CalcLen()
            If TypeOf (curEle) Is FamilyInstance Then
                '在判断一次看是不是柱
                Dim tmpGridderWidth As Double = 0 '圆柱外径
                Dim tmpGridderHeight As Double = 0 '圆柱高度
                MemoryProperDataClass.GetGriderHeight(m_doc, curEle, tmpGridderHeight, tmpGridderWidth, Nothing)
                ' The section counts as a column when width times height is within 100 of tmpArea.
                ' Width 200 and height 1000 give 200,000, which matches. In that case baseLen
                ' minus vertMullionLen is used as the length, and curPolyPole and dblZjcVol are
                ' deducted.
                If Abs(tmpGridderWidth * tmpGridderHeight - tmpArea) < 100 Then
                    calcResult.formula = strBaseLen & CTDbl(baseLen / 1000) & strZJCTY & CTDbl(vertMullionLen / 1000) & _
                    strLen & CTDbl(tmpGridderHeight / 1000) & strWidth & CTDbl(tmpGridderWidth / 1000) _
                    & _
                                         strZYGTYBZJC & CTDbl(curPolyPole / 1000 / 1000 / 1000) & _
                                         strDshZJ & CTDbl(dblZjcVol / 1000 / 1000 / 1000)
                    calcResult.result = (baseLen - vertMullionLen) * tmpGridderHeight * _
                                        tmpGridderWidth / 1000 / 1000 / 1000 - curPolyPole / 1000 / 1000 / 1000 - _
                                        dblZjcVol / 1000 / 1000 / 1000
                Else
                    ' This branch deducts only the column intersection volume, not the DLJC
                    ' volume.
                    calcResult.formula = strTnp & CTDbl(tmpArea / 1000 / 1000) & "×(" & strBaseLen & CTDbl(baseLen / 1000)
                    calcResult.formula = calcResult.formula & strZYGTYBZJC & CTDbl(interVertVol / 1000 / 1000 / 1000)
                    calcResult.result = (tmpArea * baseLen - interVertVol) / 1000 / 1000 / 1000
                End If
            Else
                calcResult.formula = strTnp & CTDbl(tmpArea / 1000 / 1000) & "×(" & strBaseLen & CTDbl(baseLen / 1000)
                calcResult.formula = calcResult.formula & strZYGTYBZJC & CTDbl(interVertVol / 1000 / 1000 / 1000) _
                                     & strZyghpdTYBZJC & CTDbl(objInterVolCal.interDLJCVol / 1000 / 1000 / 1000)
                calcResult.result = (tmpArea * baseLen - interVertVol - objInterVolCal.interDLJCVol) / 1000 / 1000 / 1000
            End If
        End If

        ' Runs after formula and result are set, passing along the collected exclusion elements.
        GetDedectionsCheckContent(curEle, lstDLJCAndZjc, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region
End Class
