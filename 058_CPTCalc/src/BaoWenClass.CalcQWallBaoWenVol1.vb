' Both overloads of CalcQWallBaoWenVol1 compute a net quantity for the current element (curEle)
' and build a matching formula string. Each first reads arrRule to decide which class-level
' neighbour collections count as deductions. With walls present, the second overload works wall by
' wall from the caller's length, height and area arrays, while the first uses the walls only for
' door areas and the ply lookup. Otherwise, both measure the element through CalcPoleLen,
' CalcWallLen and GetDecorateAverGirderBoardPly, and when isRect is False both replace the result
' with polygonZQBWArea minus the parts from GetWQMSubArea. The first accumulates into calcResult
' and multiplies by ply/1000, while the second writes its ByRef result and formula, and both end
' with GetDedectionsCheckContent.
Imports Microsoft.VisualBasic.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Structure
Imports System.Math
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib.SpecialFunction
Imports CADLib.Function
Imports CptLib
Imports BaseControlLib
Imports CADLib
Imports System.Convert
Imports Graphics2DLib
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports ComponentLib
Imports CADLib.Function.RevitSpecFunc
Imports System.Runtime.InteropServices
Imports RevitGeometryLib.Conversion
Imports CPTCalc.SolidElem
Imports RevitGeometryLib.Calculate
Imports ElevationLib
Imports RevitGeometryLib.Obstruction
Imports ComponentLib.CalcElem
Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' ´˛¸˛ Qε Ć˝ą§żé ˛ß»®/ĎĽλÁ ˛ß»®
    ''' </summary>
    Private Sub CalcQWallBaoWenVol1(ByVal decSolid As Solid, ByVal face As Autodesk.Revit.DB.Face, ByVal baowenGraphy As CADLib.GraphicsBlock, _
                                    ByVal wallList As List(Of Autodesk.Revit.DB.Wall), ByVal len As Double(), ByVal wallHeight As Double(), _
                                    ByVal ply As Double, ByVal polygonZQBWArea As Double, _
                                    ByVal baowenLen As Double, ByVal baowenHeight As Double, _
                                    ByVal colWallParam As Microsoft.VisualBasic.Collection, ByVal isRect As Boolean, _
                                    ByVal arrRule As System.Collections.ArrayList, _
                                    ByVal poleLen As Double(), ByVal tWallLen As Double(), _
                                    ByVal doorArea As Double(), ByVal bayWindowArea As Double, _
                                    ByVal qWallLen As Double(), _
                                    ByVal doorWindowAreaFormula As String, ByVal bayWindowFormula As String, _
                                    ByVal qm3DCheckIdInfo As QM3DCheckIdClass, ByRef calcResult As CalcResult, _
                                    ByVal countItem As String)
        '˝ç¶¨˛ι˝çÓôĆü
        Dim decInterElemInfo As New decInterElem
        '˝çÓôÓÎĎ·Ă»Í¨ąýąć»®Řa»ÇµÄ¸˝Ó¦¶ÎÓň
        Dim colInterElemInclude As New Microsoft.VisualBasic.Collection
        '¶¨ŇĺĆ˝˛ăµÄ ăż ˛ÄÖĘ
        Dim includeMCD As Boolean = False
        ' These two strings stay empty unless the door/window rule is listed, and that emptiness
        ' later decides whether the caller's formula text is appended at all.
        Dim doorWindowAreaFormulaMCD As String = String.Empty
        Dim bayWindowFormulaMCD As String = String.Empty
        ' qHouseBoard and qHouseGirder stay Nothing when their rules are absent, so the ply lookup
        ' receives Nothing for those kinds rather than the class collections.
        Dim qHouseBoard As Microsoft.VisualBasic.Collection = Nothing
        Dim qHouseGirder As Microsoft.VisualBasic.Collection = Nothing
        ' Each matched rule string fills one collection of decInterElemInfo; an unmatched rule
        ' leaves that collection unset, so the length and area helpers and GetWQMSubArea find
        ' nothing of that kind to deduct. A Nothing or empty arrRule therefore means no deductions
        ' from neighbours.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("Ö§Öů˝çÓô") Then
                '˝çÓôÖ§Öů
                decInterElemInfo.ColInterPole = Me.colPole
            End If
            If arrRule.Contains("Ç˝Ěĺ˝çÓô") Then
                '˝çÓôÇ˝
                decInterElemInfo.ColInterTWall = Me.colTwall
            End If
            ' Either of the two rule strings enables the floor collection, both for the ply lookup
            ' through qHouseBoard and for the deductions in decInterElemInfo.
            If arrRule.Contains("łˇľ°˛ÄÓň˝çÓô") OrElse arrRule.Contains("˛Ęż´Ćě˝çÓô") Then
                '˝çÓôłˇľ°˛ÄÓň/˛Ęż´Ćě 
                qHouseBoard = colFloor
                decInterElemInfo.ColInterBoard = colFloor
            End If
            ' This is the only rule that also carries the caller's formula text forward and sets
            ' includeMCD, which later pulls in door areas, the bay window area and the colMCD ids.
            If arrRule.Contains("ÁşÂŤ˝çÓô") Then
                '˝çÓôÁşÂŤ
                decInterElemInfo.ColInterMcd = Me.colMCD
                doorWindowAreaFormulaMCD = doorWindowAreaFormula
                bayWindowFormulaMCD = bayWindowFormula
                includeMCD = True
            End If
            If arrRule.Contains("Áş˝çÓô") Then
                '˝çÓôÁş
                qHouseGirder = colGirder
                decInterElemInfo.ColInterGirder = Me.colGirder
            End If
            If arrRule.Contains("·żÎż˝çÓô") Then
                '˝çÓô·żÎż
                decInterElemInfo.ColInterQWall = Me.colQwall
            End If
        End If
        '┴˝ÖÁ┴˝ľŕŔŽąřď
        If Not wallList Is Nothing AndAlso wallList.Count > 0 Then
            Dim poleL As Double = 0
            Dim twallL As Double = 0
            Dim qwallL As Double = 0
            Dim doorA As Double = 0
            ' The loop only does work when includeMCD is set; doorArea must then have at least
            ' wallList.Count entries, and doorA ends as their sum.
            For i As Integer = 0 To wallList.Count - 1
                If includeMCD Then
                    '˝çÓôÁşÂŤµÄĂćĽä
                    doorA = doorA + doorArea(i)
                    For Each floorid As Integer In qm3DCheckIdInfo.colMCD
                        ' The same ids are offered again on every wall pass; Collection.Add throws
                        ' on a duplicate key, so this Contains check keeps each id once, keyed by
                        ' its string form.
                        If Not colInterElemInclude.Contains(floorid) Then
                            colInterElemInclude.Add(floorid, floorid.ToString)
                        End If
                    Next
                End If

            Next
            ' The bay window area is added once after the loop, not once per wall, so doorA holds
            ' all door areas plus one bay window area.
            If includeMCD Then
                doorA = doorA + bayWindowArea
            End If
            '¸˝Ó¦µÄÁÚ˝ÓąŘĎľ ąý˛»ąýµÄÖ§Öů ·żÎż ąć一µÄÁşÂŤÇţżň µÄĂćĽä¶ł …άÌ
            '¶¨ŇĺąýµđżéŇ»ŔŕµÄ◊¶▒Ý
            Dim interOverBao As New List(Of OverObjClass)
            '¶¨ŇĺÓÎŐýłŁąć»®°üÎ§łß─ńąć»®µÄ˛ß»® ┤Ű┼┼ł˝µÄ Óďľ°ż¬┘└ ŁťąŤ╗ˇ╚░ ĘĂ׼░Ńé ▓Éľ°ą¨őĄ 
            Dim baowen_Graphy As CADLib.GraphicsBlock() = Nothing
            '¶¨ŇĺAĽ┬Í▓┤čż┴╣Ę┐ČóąăĄ▒┐ĹóąăÁ╠Ď│ÄŮ˛╝┴╣Ę┐Ź Ąĺ ŮÁ ╠ÇŞ ┐ĹóąăÁ╠Ď┘ě┬ĆóąăÂ╬┐ĹóąăÁ╠Ď│ÄŮ˛╝┴╣Ř˝Ęą╝Ř┐Ę 
            Dim decTotalArea As Double = 0
            Dim decTotalAreaTWall As Double = 0
            Dim decTotalAreaQWall As Double = 0
            ' The same list instances are passed to all three length calls and to the ply lookup,
            ' so whatever one call adds to them is visible to the calls after it.
            Dim overObjId As New List(Of Integer)
            '┤Ëλ┴╣Ę┐Ť├ÄŐôÁąăÁ╠Ä│ÄŮ˛╝ΝŽĂ╗ÁŇ╝Ä˛ß»µ»µÁ│┐╝
            Dim qHouseCommonLen As Double = CalcPoleLen(decInterElemInfo.ColInterPole, curEle, baowenGraphy, baowen_Graphy, overObjId, interOverBao, decTotalArea, colInterElemInclude)
            Dim baowen_LenT As Double = CalcWallLen(decInterElemInfo.ColInterTWall, curEle, baowenGraphy, baowen_Graphy, overObjId, interOverBao, decTotalAreaTWall, colInterElemInclude)
            Dim baowen_LenQ As Double = CalcWallLen(decInterElemInfo.ColInterQWall, curEle, baowenGraphy, baowen_Graphy, overObjId, interOverBao, decTotalAreaQWall, colInterElemInclude)
            'ŞíżĽŔýĘý
            Dim baowen_Requirelay As String = ""
            ' The ply and its formula text are taken from wallList(0) alone; the ply is subtracted
            ' from baowenHeight, and baowen_Requirelay is inserted into the formula right after
            ' the height.
            Dim baowen_WallLayPly As Double = GetDecorateAverGirderBoardPly(wallList(0), baowenGraphy, _
                                                          qHouseGirder, qHouseBoard, Me.colPole, _
                                                          Me.colWall, Me.lineDecoUpheight, Me.lineDecoDownheight, _
                                                          baowen_Requirelay, colInterElemInclude, overObjId)
            ' Lengths appear divided by 1000 and areas by 1000*1000, matching the scaling in the
            ' result below; the trailing "-" is either followed by the formula texts appended
            ' later or trimmed off.
            calcResult.formula &= "(" & CTDbl(baowenLen / 1000) & "-½Ě┐ă" & CTDbl(qHouseCommonLen / 1000) & "-Ęż╬┐│ÔłÁ" & CTDbl(baowen_LenT / 1000) & "-╝Ç╔│¸╢│" & CTDbl(baowen_LenQ / 1000) & _
                ")*(" & CTDbl(baowenHeight / 1000) & baowen_Requirelay & "-ÁŁČ░Á«│┘Ěë├╗ĚĹ╗╔ąË┐ťŽŞ├ÄŃč┬ĆóąăÂ╬┐ĹóąăÁ╠Ď│ÄŮ˛╝│├╗╠ÁŇ╬ĽŮÁôĆ»" & CTDbl(decTotalArea / 1000 / 1000) & _
                "-Ęż╬┐│ÔłÁ" & CTDbl(decTotalAreaTWall / 1000 / 1000) & "-╝Ç╔│¸╢│" & CTDbl(decTotalAreaQWall / 1000 / 1000) & "-"

            ' CLng rounds each factor to a whole number (half to even) and the product is a Long.
            ' Example: baowenLen 6000, qHouseCommonLen 400, both wall lengths 0, baowenHeight
            ' 3000, ply 120 gives 5600*2880 = 16128000, /1000/1000 = 16.128, before doorA and the
            ' area totals are taken off.
            calcResult.result += (CLng((baowenLen - qHouseCommonLen - baowen_LenT - baowen_LenQ)) * CLng((baowenHeight - baowen_WallLayPly)) / 1000 / 1000 _
                                 - doorA / 1000 / 1000 - decTotalArea / 1000 / 1000 - decTotalAreaTWall / 1000 / 1000 - decTotalAreaQWall / 1000 / 1000)
        Else
            'Ă˙│╗┴╣Ę┐Ú─Ąą
            Dim interOverBao As New List(Of OverObjClass)
            '¶¨ŇĺÓÎŐýłŁąć»®°üÎ§łß─ńąć»®µÄ˛ß»® ┤Ű┼┼ł˝µÄ Óďľ°ż¬┘└ ŁťąŤ╗ˇ╚░ ĘĂ׼░Ńé ▓Éľ°ą¨őĄ 
            Dim baowen_Graphy As CADLib.GraphicsBlock() = Nothing
            '¶¨ŇĺAĽ┬Í▓┤čż┴╣Ę┐ČóąăĄ▒┐ĹóąăÁ╠Ď│ÄŮ˛╝┴╣Ę┐Ź Ąĺ ŮÁ ╠ÇŞ ┐ĹóąăÁ╠Ď┘ě┬ĆóąăÂ╬┐ĹóąăÁ╠Ď│ÄŮ˛╝┴╣Ř˝Ęą╝Ř┐Ę 
            Dim decTotalArea As Double = 0
            Dim decTotalAreaTWall As Double = 0
            Dim decTotalAreaQWall As Double = 0
            Dim overObjId As New List(Of Integer)
            '┤Ëλ┴╣Ę┐Ť├ÄŐôÁąăÁ╠Ä│ÄŮ˛╝ΝŽĂ╗ÁŇ╝Ä˛ß»µ»µÁ│┐╝
            Dim qHouseCommonLen As Double = CalcPoleLen(decInterElemInfo.ColInterPole, curEle, baowenGraphy, baowen_Graphy, overObjId, interOverBao, decTotalArea, colInterElemInclude)
            Dim baowen_LenT As Double = CalcWallLen(decInterElemInfo.ColInterTWall, curEle, baowenGraphy, baowen_Graphy, overObjId, interOverBao, decTotalAreaTWall, colInterElemInclude)
            Dim baowen_LenQ As Double = CalcWallLen(decInterElemInfo.ColInterQWall, curEle, baowenGraphy, baowen_Graphy, overObjId, interOverBao, decTotalAreaQWall, colInterElemInclude)
            'ŞíżĽŔýĘý
            Dim baowen_Requirelay As String = ""
            ' Without walls the ply lookup works on curEle itself rather than on a wall.
            Dim baowen_WallLayPly As Double = GetDecorateAverGirderBoardPly(curEle, baowenGraphy, _
                                                          qHouseGirder, qHouseBoard, Me.colPole, _
                                                          Me.colWall, Me.lineDecoUpheight, Me.lineDecoDownheight, _
                                                          baowen_Requirelay, colInterElemInclude, overObjId)
            calcResult.formula &= "(" & CTDbl(baowenLen / 1000) & "-½Ě┐ă" & CTDbl(qHouseCommonLen / 1000) & "-Ęż╬┐│ÔłÁ" & CTDbl(baowen_LenT / 1000) & "-╝Ç╔│¸╢│" & CTDbl(baowen_LenQ / 1000) & _
               ")*(" & CTDbl(baowenHeight / 1000) & baowen_Requirelay & "-ÁŁČ░Á«│┘Ěë├╗ĚĹ╗╔ąË┐ťŽŞ├ÄŃč┬ĆóąăÂ╬┐ĹóąăÁ╠Ď│ÄŮ˛╝│├╗╠ÁŇ╬ĽŮÁôĆ»" & CTDbl(decTotalArea / 1000 / 1000) & _
               "-Ęż╬┐│ÔłÁ" & CTDbl(decTotalAreaTWall / 1000 / 1000) & "-╝Ç╔│¸╢│" & CTDbl(decTotalAreaQWall / 1000 / 1000) & "-"

            ' This branch multiplies unrounded values and subtracts no door areas; only the bay
            ' window area is taken off, and only when includeMCD is set.
            calcResult.result += ((baowenLen - qHouseCommonLen - baowen_LenT - baowen_LenQ) * (baowenHeight - baowen_WallLayPly) / 1000 / 1000 _
                                 - decTotalArea / 1000 / 1000 - decTotalAreaTWall / 1000 / 1000 - decTotalAreaQWall / 1000 / 1000)
            If includeMCD Then
                calcResult.result -= bayWindowArea / 1000 / 1000
            End If
        End If
        ' IsNullOrEmpty already covers the Length test; each appended text is followed by "-" so
        ' the next term or the trim below can follow it.
        If Not String.IsNullOrEmpty(doorWindowAreaFormulaMCD) AndAlso doorWindowAreaFormulaMCD.Length > 0 Then
            calcResult.formula &= doorWindowAreaFormulaMCD & "-"
            '˛»ĄßŐ˛├┼Ď┌┐í ąć»®Á╔ĄĂĐ▀ą╬┐í┘ß╗ßŐ§Ěë═Ű≈ą¨őĄµÁ
        End If
        If Not String.IsNullOrEmpty(bayWindowFormulaMCD) AndAlso bayWindowFormulaMCD.Length > 0 Then
            calcResult.formula &= bayWindowFormulaMCD & "-"
            '˛»ĄßŐ˛├┼Ď┌┐í ąć»®Á╔ĄĂĐ▀ą╬┐í┘ß╗ßŐ§Ěë═Ű≈ą¨őĄµÁ
        End If
        ' Exactly one trailing "-" is removed, so the formula does not end on an operator.
        If calcResult.formula.Length > 0 AndAlso calcResult.formula.EndsWith("-") Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If
        ' For a non-rectangular face the earlier work in this call is superseded. The id
        ' collection is replaced so that the ids reported afterwards are the ones GetWQMSubArea
        ' puts into it, not the colMCD ids gathered above.
        If isRect = False Then
            colInterElemInclude = New Microsoft.VisualBasic.Collection
            Dim decSubAreaInfo As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, decInterElemInfo, colInterElemInclude, countItem)
            ' The formula is assigned, not appended, so both the text built above and anything
            ' calcResult.formula held on entry are replaced.
            calcResult.formula = "[" & CTDbl(polygonZQBWArea) & "-╩«═Ű┴´" & CTDbl(decSubAreaInfo.InterPoleArea) & "-Ęż╬┐│ÔłÁ" & CTDbl(decSubAreaInfo.InterTWallArea) & "-╝Ç╔│¸╢│" & CTDbl(decSubAreaInfo.InterQWallArea) & _
                                "-│÷╬«/Á╠▓Ä" & CTDbl(decSubAreaInfo.InterBoardArea) & "-ÁĽÂ┬┴╗" & CTDbl(decSubAreaInfo.InterMcdArea) & "-ĘżĚşÁČ░" & CTDbl(decSubAreaInfo.InterGirderArea) & "-╣ńÁČ" & CTDbl(decSubAreaInfo.InterQQArea) & _
                                "-ĽąÂu" & CTDbl(decSubAreaInfo.InterTJXArea) & "-┴čŇó║╚Ű┴čŇó╝ą" & CTDbl(decSubAreaInfo.InterStairArea) & "-▓Ż─ߌĚ╗╣˝ß" & CTDbl(decSubAreaInfo.InterStepArea) & "-řŠěé╚╦╝ą«˛" & CTDbl(decSubAreaInfo.InterRampwayArea) & _
                                "-╩ĄÂ░╩░╩Á╠ĹȻǣ╔Á╠Ď" & CTDbl(decSubAreaInfo.InterTYTGArea) & "-őşĘź×ôĽ«" & CTDbl(decSubAreaInfo.InterYXArea) & "-╦í" & CTDbl(decSubAreaInfo.InterYPArea) & "-├Ě" & CTDbl(decSubAreaInfo.InterCTArea) & "-├ËĄ┴" & CTDbl(decSubAreaInfo.InterGLArea) & "-╩«şąů˛" & CTDbl(decSubAreaInfo.InterKTBArea)
            ' The result is assigned from polygonZQBWArea minus seventeen sub-areas, with no 1000
            ' scaling, so these values are used as given and any earlier accumulation in
            ' calcResult.result is dropped.
            calcResult.result = polygonZQBWArea - decSubAreaInfo.InterPoleArea - decSubAreaInfo.InterTWallArea - decSubAreaInfo.InterQWallArea - decSubAreaInfo.InterBoardArea - decSubAreaInfo.InterMcdArea - _
                decSubAreaInfo.InterGirderArea - decSubAreaInfo.InterQQArea - decSubAreaInfo.InterTJXArea - decSubAreaInfo.InterStairArea - decSubAreaInfo.InterStepArea - _
                decSubAreaInfo.InterRampwayArea - decSubAreaInfo.InterTYTGArea - decSubAreaInfo.InterYXArea - decSubAreaInfo.InterYPArea - _
                decSubAreaInfo.InterCTArea - decSubAreaInfo.InterGLArea - decSubAreaInfo.InterKTBArea
        End If
        ' The formula built so far is wrapped in parentheses and multiplied by the thickness
        ' ply/1000.
        calcResult.formula = "┼╠ĄǬ├ăŇę(" & calcResult.formula & ")*Δ╚ŁČ░" & CTDbl(ply / 1000)

        ' This scales whatever calcResult.result holds, including anything it held on entry; for
        ' example 16.128 with ply 200 becomes 16.128*0.2 = 3.2256.
        calcResult.result = calcResult.result * ply / 1000
        ' colInterElemInclude holds the colMCD ids in the rectangular case and the ids from
        ' GetWQMSubArea otherwise.
        GetDedectionsCheckContent(curEle, colInterElemInclude, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' ´˛¸˛ Qε Ć˝ą§żé ˛ß»®----┴˝ÖŁÖ─┼á°çÔďĹ| °Ř╝█
    ''' </summary>
    ''' <param name="baowenGraphy">Čů╗»żÁŢĘÍ┘ß°┬ĆóąăÂ╬ «ąöÚÚĽ˝Ş°ĹôĂÂĂÂ</param>
    ''' <param name="face">Á┬層╗│╚ÎÓŐĘ╗░ň°Ř╝█</param>
    ''' <param name="wallList">Ç˝Ěĺ╝»╬« ╬«Ą┴║═čņÁťź┼čĆģ│┬╬»┬ĆóąăĽlgΡś┐ĹóąăÁ╠Ď│ÄŮ˛╝Ś«█řÓÚ╗╗╝Íů⼧Ô¤ÁĽέ°Ď</param>
    ''' <param name="len">ĎĚ〹ąăĂ</param>
    ''' <param name="polygonZQBWArea">Á┬層╗│╚Ěµ╬»</param>
    ''' <param name="baowenLen">ąŹα═╬░│±ą└µ┼│┐˝ăÁĂĐąăÁĚĚ〹ąăĂé ▓Éľ°ą¨őĄµÁ</param>
    ''' <param name="baowenHeight">ąŹα═╬░│±ą└µ┼│┐˝ăÁ▓Ä¶═┬░│±ą└µ┼│┐˝ăłă╣«ÁÎ╝ĎĂ˝ýżą└ŹÎËÁ </param>
    ''' <param name="colWallParam">Á┬层╗│║˝°Ř╝█</param>
    ''' <param name="countItem">ť┤Âµ┼┼°ÔôÁ</param>
    Private Sub CalcQWallBaoWenVol1(ByVal decSolid As Solid, ByVal face As Autodesk.Revit.DB.Face, ByVal baowenGraphy As CADLib.GraphicsBlock, _
                                    ByVal wallList As List(Of Autodesk.Revit.DB.Wall), ByVal len As Double(), ByVal wallHeight As Double(), _
                                    ByVal polygonZQBWArea As Double, _
                                    ByVal baowenLen As Double, ByVal baowenHeight As Double, _
                                    ByVal colWallParam As Microsoft.VisualBasic.Collection, ByVal isRect As Boolean, _
                                    ByVal arrRule As System.Collections.ArrayList, _
                                    ByVal poleLen As Double(), ByVal tWallLen As Double(), _
                                    ByVal doorArea As Double(), _
                                    ByVal qWallLen As Double(), _
                                    ByVal doorWindowAreaFormula As String, _
                                    ByVal qm3DCheckIdInfo As QM3DCheckIdClass, ByRef calcResult As CalcResult, _
                                    ByRef result As Double, ByRef formula As String, _
                                    ByVal countItem As String)
        '˝ç¶¨˛ι˝çÓôĆü
        Dim decInterElemInfo As New decInterElem
        '˝çÓôÓÎĎ·Ă»Í¨ąýąć»®Řa»ÇµÄ¸˝Ó¦¶ÎÓň
        Dim colInterElemInclude As New Microsoft.VisualBasic.Collection
        '¶¨ŇĺĆ˝˛ăµÄ ăż ˛ÄÖĘ
        Dim includePole As Boolean = False
        ' These flags let the per-wall loop read poleLen, tWallLen, doorArea and qWallLen only for
        ' chosen rules; arrays for unchosen rules are never read.
        Dim includeTWall As Boolean = False
        Dim includeMCD As Boolean = False
        Dim includeQwall As Boolean = False
        Dim doorWindowAreaFormulaMCD As String = String.Empty
        Dim qHouseBoard As Microsoft.VisualBasic.Collection = Nothing
        Dim qHouseGirder As Microsoft.VisualBasic.Collection = Nothing
        ' The rule mapping matches the other overload except that there is no bay window formula
        ' here.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("Ö§Öů˝çÓô") Then
                '˝çÓôÖ§Öů
                includePole = True
                decInterElemInfo.ColInterPole = Me.colPole
            End If
            If arrRule.Contains("Ç˝Ěĺ˝çÓô") Then
                '˝çÓôÇ˝
                includeTWall = True
                decInterElemInfo.ColInterTWall = Me.colTwall
            End If
            If arrRule.Contains("łˇľ°˛ÄÓň˝çÓô") OrElse arrRule.Contains("˛Ęż´Ćě˝çÓô") Then
                '˝çÓôłˇľ°˛ÄÓň/˛Ęż´Ćě 
                qHouseBoard = colFloor
                decInterElemInfo.ColInterBoard = colFloor
            End If
            If arrRule.Contains("ÁşÂŤ˝çÓô") Then
                '˝çÓôÁşÂŤ
                decInterElemInfo.ColInterMcd = Me.colMCD
                doorWindowAreaFormulaMCD = doorWindowAreaFormula
                includeMCD = True
            End If
            If arrRule.Contains("Áş˝çÓô") Then
                '˝çÓôÁş
                qHouseGirder = colGirder
                decInterElemInfo.ColInterGirder = Me.colGirder
            End If
            If arrRule.Contains("·żÎż˝çÓô") Then
                '˝çÓô·żÎż
                includeQwall = True
                decInterElemInfo.ColInterQWall = Me.colQwall
            End If
        End If

        ' A VB array bound is the upper index, so each array has wallList.Count+1 slots. Slots
        ' never filled stay 0 for the ply and Nothing for the text, and Nothing concatenates as an
        ' empty string.
        Dim baowenLayPly(wallList.Count) As Double
        Dim baowenLayRequire(wallList.Count) As String
        '┴˝ÖÁ┴˝ľŕŔŽąřď
        If Not wallList Is Nothing AndAlso wallList.Count > 0 Then
            For i As Integer = 0 To wallList.Count - 1
                Dim wall As Wall = wallList(i)
                If Not wall Is Nothing Then
                    Dim baowenOutlineImage As GraphicsBlock = Nothing
                    Dim baowenInnerImage As GraphicsBlock = Nothing
                    Dim baowenWindowImage As GraphicsBlock = Nothing
                    ' When colWallParam holds anything it acts as a filter. A wall whose id, as a
                    ' string, is not a key is skipped here and keeps ply 0, so the second loop
                    ' still counts it with its full height. When colWallParam is Nothing or empty,
                    ' every wall falls through with no images and uses baowenGraphy.
                    If Not colWallParam Is Nothing AndAlso colWallParam.Count > 0 Then
                        If colWallParam.Contains(CStr(wall.Id.IntegerValue)) Then
                            Dim colGraphic As Microsoft.VisualBasic.Collection = colWallParam.Item(CStr(wall.Id.IntegerValue))
                            If Not colGraphic Is Nothing AndAlso colGraphic.Count > 0 Then
                                ' Collection items are 1-based; positions 1 to 3 supply the
                                ' outline, inner and window images.
                                baowenOutlineImage = colGraphic(1)
                                baowenInnerImage = colGraphic(2)
                                baowenWindowImage = colGraphic(3)
                            End If
                        Else
                            Continue For
                        End If
                    End If
                    ' Without an inner image, the window image is used if present, otherwise
                    ' baowenGraphy. With an inner image, only the outline image is used, and a
                    ' missing outline leaves the ply at 0.
                    If baowenInnerImage Is Nothing Then
                        If baowenWindowImage Is Nothing Then
                            ' Nothing is passed as the last argument in this loop, whereas the
                            ' whole-element branch passes its overObjId list.
                            baowenLayPly(i) = GetDecorateAverGirderBoardPly(wall, baowenGraphy, _
                                                                      qHouseGirder, qHouseBoard, Me.colPole, _
                                                                      Me.colWall, Me.lineDecoUpheight, Me.lineDecoDownheight, _
                                                                      baowenLayRequire(i), colInterElemInclude, Nothing)
                        Else
                            baowenLayPly(i) = GetDecorateAverGirderBoardPly(wall, baowenWindowImage, _
                                                                      qHouseGirder, qHouseBoard, Me.colPole, _
                                                                      Me.colWall, Me.lineDecoUpheight, Me.lineDecoDownheight, _
                                                                      baowenLayRequire(i), colInterElemInclude, Nothing)
                        End If
                    Else
                        ' The defaults of 0 and "" are what the wall keeps when there is no
                        ' outline image.
                        Dim windowLay As Double = 0
                        Dim qmLayRequire As String = ""
                        If Not baowenOutlineImage Is Nothing Then
                            windowLay = GetDecorateAverGirderBoardPly(wall, baowenOutlineImage, _
                                                                      qHouseGirder, qHouseBoard, Me.colPole, _
                                                                      Me.colWall, Me.lineDecoUpheight, Me.lineDecoDownheight, _
                                                                      qmLayRequire, colInterElemInclude, Nothing)
                        End If
                        baowenLayPly(i) = windowLay
                        baowenLayRequire(i) = qmLayRequire
                    End If
                End If
            Next
        End If
        ' The second pass reads len and wallHeight at every index, so both must have at least
        ' wallList.Count entries.
        If Not wallList Is Nothing AndAlso wallList.Count > 0 Then
            For i As Integer = 0 To wallList.Count - 1
                ' Each deduction starts at 0 and stays 0 unless its rule was listed, so an
                ' unlisted kind subtracts nothing from that wall.
                Dim pole1 As Double = 0   '┐ĹóąăÁ╠Ď│ÄŮ˛╝Ď┌Ś « ┐ĹóąăÁ
                Dim twall1 As Double = 0
                Dim doorA As Double = 0
                Dim qwall1 As Double = 0

                '˝çÓôÖ§Öů
                If includePole Then
                    pole1 = poleLen(i)
                End If
                '˝çÓôÇ˝
                If includeTWall Then
                    twall1 = tWallLen(i)
                End If
                If includeMCD Then
                    doorA = doorArea(i)
                End If
                If includeQwall Then
                    qwall1 = qWallLen(i)
                End If


                ' Each wall appends its own parenthesised length term times its height and layer
                ' text.
                formula &= "(" & CTDbl(len(i) / 1000) & "-½Ě┐ă" & CTDbl(pole1 / 1000) & "-Ęż╬┐│ÔłÁ" & CTDbl(twall1 / 1000) & "-╝Ç╔│¸╢│" & CTDbl(qwall1 / 1000) & _
                    ")*(" & CTDbl(wallHeight(i) / 1000) & baowenLayRequire(i) & "-ÁŁČ░Á«│┘Ěë├╗ĚĹ╗╔ąË┐ťŽŞ├ÄŃč┬ĆóąăÂ╬┐ĹóąăÁ╠Ď│ÄŮ˛╝│├╗╠ÁŇ╬ĽŮÁôĆ»"

                ' Example: len 4000, pole1 300, twall1 200, qwall1 0, wallHeight 2800, ply 100,
                ' doorA 1500000 gives 3500*2700 = 9450000, /1000/1000 = 9.45, minus 1.5 = 7.95
                ' added to result. CLng rounds each factor half to even, and the product is a
                ' Long.
                result += ((CLng(len(i) - pole1 - twall1 - qwall1)) * (CLng(wallHeight(i) - baowenLayPly(i))) / 1000 / 1000 _
                                    - doorA / 1000 / 1000)
            Next
        Else
            'Ă˙│╗┴╣Ę┐Ú─Ąą
            Dim interOverBao As New List(Of OverObjClass)
            '¶¨ŇĺÓÎŐýłŁąć»®°üÎ§łß─ńąć»®µÄ˛ß»® ┤Ű┼┼ł˝µÄ Óďľ°ż¬┘└ ŁťąŤ╗ˇ╚░ ĘĂ׼░Ńé ▓Éľ°ą¨őĄ 
            Dim baowen_Graphy As CADLib.GraphicsBlock() = Nothing
            '¶¨ŇĺAĽ┬Í▓┤čż┴╣Ę┐ČóąăĄ▒┐ĹóąăÁ╠Ď│ÄŮ˛╝┴╣Ę┐Ź Ąĺ ŮÁ ╠ÇŞ ┐ĹóąăÁ╠Ď┘ě┬ĆóąăÂ╬┐ĹóąăÁ╠Ď│ÄŮ˛╝┴╣Ř˝Ęą╝Ř┐Ę 
            Dim decTotalArea As Double = 0
            Dim decTotalAreaTWall As Double = 0
            Dim decTotalAreaQWall As Double = 0
            ' As in the other overload, this list and interOverBao are shared by the three length
            ' calls and the ply lookup below.
            Dim overObjId As New List(Of Integer)
            '┤Ëλ┴╣Ę┐Ť├ÄŐôÁąăÁ╠Ä│ÄŮ˛╝ΝŽĂ╗ÁŇ╝Ä˛ß»µ»µÁ│┐╝
            Dim qHouseCommonLen As Double = CalcPoleLen(decInterElemInfo.ColInterPole, curEle, baowenGraphy, baowen_Graphy, overObjId, interOverBao, decTotalArea, colInterElemInclude)
            Dim baowen_LenT As Double = CalcWallLen(decInterElemInfo.ColInterTWall, curEle, baowenGraphy, baowen_Graphy, overObjId, interOverBao, decTotalAreaTWall, colInterElemInclude)
            Dim baowen_LenQ As Double = CalcWallLen(decInterElemInfo.ColInterQWall, curEle, baowenGraphy, baowen_Graphy, overObjId, interOverBao, decTotalAreaQWall, colInterElemInclude)

            'ŞíżĽŔýĘý
            Dim baowen_Requirelay As String = ""
            ' The ply comes from curEle, and baowen_Requirelay receives the text placed after the
            ' height in the formula.
            Dim baowen_WallLayPly As Double = GetDecorateAverGirderBoardPly(curEle, baowenGraphy, _
                                                          qHouseGirder, qHouseBoard, Me.colPole, _
                                                          Me.colWall, Me.lineDecoUpheight, Me.lineDecoDownheight, _
                                                          baowen_Requirelay, colInterElemInclude, overObjId)
            ' This branch writes to the result and formula parameters, like the per-wall
            ' branch above.
            formula &= "(" & CTDbl(baowenLen / 1000) & "-½Ě┐ă" & CTDbl(qHouseCommonLen / 1000) & "-Ęż╬┐│ÔłÁ" & CTDbl(baowen_LenT / 1000) & "-╝Ç╔│¸╢│" & CTDbl(baowen_LenQ / 1000) & _
                ")*(" & CTDbl(baowenHeight / 1000) & baowen_Requirelay & "-ÁŁČ░Á«│┘Ěë├╗ĚĹ╗╔ąË┐ťŽŞ├ÄŃč┬ĆóąăÂ╬┐ĹóąăÁ╠Ď│ÄŮ˛╝│├╗╠ÁŇ╬ĽŮÁôĆ»" & CTDbl(decTotalArea / 1000 / 1000) & _
                "-Ęż╬┐│ÔłÁ" & CTDbl(decTotalAreaTWall / 1000 / 1000) & "-╝Ç╔│¸╢│" & CTDbl(decTotalAreaQWall / 1000 / 1000) & "-"

            ' The values are not rounded with CLng here, and no door areas are subtracted on this
            ' path.
            result += ((baowenLen - qHouseCommonLen - baowen_LenT - baowen_LenQ) * (baowenHeight - baowen_WallLayPly) / 1000 / 1000 _
                                 - decTotalArea / 1000 / 1000 - decTotalAreaTWall / 1000 / 1000 - decTotalAreaQWall / 1000 / 1000)
        End If
        ' Only the door/window formula is appended; this overload takes no bay window formula.
        If Not String.IsNullOrEmpty(doorWindowAreaFormulaMCD) AndAlso doorWindowAreaFormulaMCD.Length > 0 Then
            formula &= doorWindowAreaFormulaMCD & "-"
            '˛»ĄßŐ˛├┼Ď┌┐í ąć»®Á╔ĄĂĐ▀ą╬┐í┘ß╗ßŐ§Ěë═Ű≈ą¨őĄµÁ
        End If


        ' Exactly one trailing "-" is trimmed from the ByRef formula.
        If formula.Length > 0 AndAlso formula.EndsWith("-") Then
            formula = formula.Substring(0, formula.Length - 1)
        End If
        ' A fresh id collection is made so that the ids reported later come from GetWQMSubArea.
        If isRect = False Then
            colInterElemInclude = New Microsoft.VisualBasic.Collection
            Dim decSubAreaInfo As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, decInterElemInfo, colInterElemInclude, countItem)
            ' Both formula and result are assigned here, which discards what the caller passed in
            ' and what was built above.
            formula = "[" & CTDbl(polygonZQBWArea) & "-╩«═Ű┴´" & CTDbl(decSubAreaInfo.InterPoleArea) & "-Ęż╬┐│ÔłÁ" & CTDbl(decSubAreaInfo.InterTWallArea) & "-╝Ç╔│¸╢│" & CTDbl(decSubAreaInfo.InterQWallArea) & _
                                "-│÷╬«/Á╠▓Ä" & CTDbl(decSubAreaInfo.InterBoardArea) & "-ÁĽÂ┬┴╗" & CTDbl(decSubAreaInfo.InterMcdArea) & "-ĘżĚşÁČ░" & CTDbl(decSubAreaInfo.InterGirderArea) & "-╣ńÁČ" & CTDbl(decSubAreaInfo.InterQQArea) & _
                                "-ĽąÂu" & CTDbl(decSubAreaInfo.InterTJXArea) & "-┴čŇó║╚Ű┴čŇó╝ą" & CTDbl(decSubAreaInfo.InterStairArea) & "-▓Ż─ߌĚ╗╣˝ß" & CTDbl(decSubAreaInfo.InterStepArea) & "-řŠěé╚╦╝ą«˛" & CTDbl(decSubAreaInfo.InterRampwayArea) & _
                                "-╩ĄÂ░╩░╩Á╠ĹȻǣ╔Á╠Ď" & CTDbl(decSubAreaInfo.InterTYTGArea) & "-őşĘź×ôĽ«" & CTDbl(decSubAreaInfo.InterYXArea) & "-╦í" & CTDbl(decSubAreaInfo.InterYPArea) & "-├Ě" & CTDbl(decSubAreaInfo.InterCTArea) & "-├ËĄ┴" & CTDbl(decSubAreaInfo.InterGLArea) & "-╩«şąů˛" & CTDbl(decSubAreaInfo.InterKTBArea)
            ' No ply factor is applied in this overload, so result stays an area, unlike
            ' calcResult.result in the other overload.
            result = polygonZQBWArea - decSubAreaInfo.InterPoleArea - decSubAreaInfo.InterTWallArea - decSubAreaInfo.InterQWallArea - decSubAreaInfo.InterBoardArea - decSubAreaInfo.InterMcdArea - _
                decSubAreaInfo.InterGirderArea - decSubAreaInfo.InterQQArea - decSubAreaInfo.InterTJXArea - decSubAreaInfo.InterStairArea - decSubAreaInfo.InterStepArea - _
                decSubAreaInfo.InterRampwayArea - decSubAreaInfo.InterTYTGArea - decSubAreaInfo.InterYXArea - decSubAreaInfo.InterYPArea - _
                decSubAreaInfo.InterCTArea - decSubAreaInfo.InterGLArea - decSubAreaInfo.InterKTBArea
        End If
        ' calcResult is used only here in this overload; the computed quantity and text go through
        ' result and formula instead.
        GetDedectionsCheckContent(curEle, colInterElemInclude, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
