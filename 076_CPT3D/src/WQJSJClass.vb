' Builds a 3D wall-relation element for a line or arc and ties it to a matching wall. CPTView
' hands off to AddData only when SetCptColor returns False. AddData reads top and bottom settings
' from GetDecorateInfo. When either is a keyword naming a wall or column height, GetWQJSJWalll
' finds a wall whose geometry matches, and that wall's heights and type parameters give the top,
' sloped top and bottom. The result goes to Cad3D.AddBuildingElement as an IfcWallRelation record
' with the wall id as RelationWall.
Imports Func

Public Class WQJSJClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 701
    Public Sub New()
    End Sub
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = False Then
            Call AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        ' minupH and mindownH come back as text holding either a number or a keyword such as 取墙高.
        ' Which one it is decides below whether a wall is consulted.
        Dim minupH As String = Nothing
        Dim Thinckness As String = Nothing
        Dim mindownH As String = Nothing
        Dim minUpPt As CadLib.PointDouble
        Dim minDownPt As CadLib.PointDouble

        Call GetDecorateInfo(fno, fid, floorNum, minupH, Thinckness, mindownH, minUpPt, minDownPt)

        Dim rec As New CadLib.GraphyRec
        Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)

        Dim wrec As New CadLib.GraphyRec
        ' A negative record type forces both settings to wall keywords, so such objects always
        ' take their heights from the matched wall.
        If rec.type < 0 Then
            minupH = "取墙高"
            mindownH = "取墙底"
        End If
        Dim wid As Integer
        Dim wfno As Integer
        Dim minUp As Double
        Dim minDown As Double
        Dim minBottom As Double
        Dim maxUp As Double
        Dim dminDown As Double
        Dim dgetInputHight As Double
        ' A keyword on either setting sends both through the wall path. Each value is still tested
        ' with IsNumeric there, so a number on the other setting is kept.
        If minupH = "取墙高" OrElse minupH = "取墙(柱)保温顶标高(3000)" OrElse minupH = "取墙(柱)保温顶标高" OrElse
            minupH = "取柱高" OrElse minupH = "取墙顶" OrElse mindownH = "取墙底" OrElse mindownH = "取墙(柱)保温底标高(0)" OrElse mindownH = "取墙(柱)保温底标高" OrElse
            mindownH = "取柱底" Then
            '取墙高
            Call GetWQJSJWalll(fno, fid, wfno, wid)
            ' Only the matched id wid is used, since wfno is reset to the base wall layer number
            ' before the wall is read. With no match, wid is 0.
            wfno = LayerObjectClass.Swalefno(fno, WallClass.MFno)
            Dim wallRec As New CadLib.GraphyRec
            Dim wallObj As CadLib.GraphicsBlock = CadObj.GetObjValue(wfno, wid, wallRec)
            ' With no wall, or one of type zero or below, the element runs from 0 up to
            ' curfloorHeight with a level top.
            If wallObj Is Nothing Then
                minUp = curfloorHeight
                minDown = minUp
                minBottom = 0
            ElseIf wallRec.type < 0 OrElse wallRec.type = 0 Then
                minUp = curfloorHeight
                minDown = minUp
                minBottom = 0
            Else
                Dim Pram() As Integer = Nothing
                Call MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(wallRec.type), Pram)
                Dim ectype As String = MemoryProperDataClass.GetClassName(wallRec.type)
                ' maxUp and dminDown take the wall's two top heights. The third output,
                ' dgetInputHight, is the default bottom in every case and the base for the panel
                ' case.
                Call GetWallUDHeight(wfno, wid, maxUp, dminDown, dgetInputHight, minUpPt, minDownPt)
                Select Case ectype
                    ' For a railing, a non-numeric top follows the wall's tops raised by Pram(0).
                    ' For example, maxUp 900 and Pram(0) 150 give minUp 1050.
                    Case "栏杆"
                        If Not IsNumeric(minupH) Then
                            minUp = maxUp + Pram(0)
                            minDown = dminDown + Pram(0)
                        Else
                            minUp = CInt(minupH)
                            minDown = minUp
                        End If
                        If Not IsNumeric(mindownH) Then
                            minBottom = dgetInputHight
                        Else
                            minBottom = CInt(mindownH)
                        End If
                    Case "栏板"
                        ' For a panel, graph type 14 adds Pram(3)+Pram(4) and type 85 adds
                        ' Pram(1)+Pram(2). The addition goes onto dgetInputHight for minUp and
                        ' onto dminDown for minDown. Any other graph type leaves both at 0 when
                        ' the top is a keyword.
                        Dim cgyType As Integer = MemoryProperDataClass.GetGraphyType(wallRec.type)
                        If Not IsNumeric(minupH) Then
                            Select Case cgyType
                                Case 14
                                    minUp = dgetInputHight + Pram(3) + Pram(4)
                                    minDown = dminDown + Pram(3) + Pram(4)
                                Case 85
                                    minUp = dgetInputHight + Pram(1) + Pram(2)
                                    minDown = dminDown + Pram(1) + Pram(2)
                            End Select
                        Else
                            minUp = CInt(minupH)
                            minDown = minUp
                        End If
                        If Not IsNumeric(mindownH) Then
                            minBottom = dgetInputHight
                        Else
                            minBottom = CInt(mindownH)
                        End If
                    ' Other wall classes use the wall's top heights unchanged.
                    Case Else
                        If Not IsNumeric(minupH) Then
                            minUp = maxUp
                            minDown = dminDown
                        Else
                            minUp = CInt(minupH)
                            minDown = minUp
                        End If

                        If Not IsNumeric(mindownH) Then
                            minBottom = dgetInputHight
                        Else
                            minBottom = CInt(mindownH)
                        End If
                End Select
            End If
        Else
            ' Reached only when neither setting is a keyword, so both must be numeric text. CInt
            ' throws InvalidCastException on other text and rounds fractions.
            minUp = CInt(minupH)
            minDown = minUp
            minBottom = CInt(mindownH)
        End If
        ' Equal tops mean a level top, sent as CZ1 = CZ2 = 0. Otherwise CZ1 and CZ2 carry minUp
        ' and minDown, the heights of the two ends.
        If minUp = minDown Then
            maxUp = 0
            dminDown = 0
        Else
            Dim minz As Double = Math.Max(maxUp, dminDown)
            maxUp = minUp
            dminDown = minDown
        End If

        ' The thickness is fixed at 10 and scaled by div like every other length in the record.
        Dim thick As Int32 = 10
        Dim dataInfo As String = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"
        ' H is measured up from minBottom. For example, minUp 1100 and minBottom 100 give H =
        ' 1000/div and Z = (floorHeight + 100)/div.
        Dim strH As String = "H=" & (minUp - minBottom) / div & ";"
        Dim strSizeInfoData As String = "CZ1=" & maxUp / div & ";" & "CZ2=" & dminDown / div & ";"
        Dim strZHight As String = "Z=" & (floorHeight + minBottom) / div & ";"
        Dim strDelta As String = "Th=" & thick / div & ";"
        ' wid is 0 when the wall path was skipped or no wall matched.
        Dim strRelatoinId As String = "RelationWall=" & wid & ";"


        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim ply As CadLib.PolyLineBlock = obj
            Dim strInfoData As String = "PTS=" & ply.ps(0).X / div & "," & ply.ps(0).Y / div & "," &
                                    ply.ps(1).X / div & "," & ply.ps(1).Y / div & ";"
            Cad3D.AddBuildingElement(dataInfo & "T=IfcWallRelation;" & strRelatoinId & strInfoData & strH & strSizeInfoData & strZHight & strDelta)
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim ply As CadLib.ArcBlock = obj
            Dim arcPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' Angles are written as 360 minus each, end angle first. For example, StartAng 30 and
            ' EndAng 120 give 240,330.
            Dim strInfoData As String = "ARC=" & arcPt.X / div & "," & arcPt.Y / div & "," &
                    r / div & "," & 360 - ply.EndAng & "," & 360 - ply.StartAng & ";"
            Cad3D.AddBuildingElement(dataInfo & "T=IfcWallRelation;" & strRelatoinId & strInfoData & strH & strSizeInfoData & strZHight & strDelta)
        End If
    End Sub
    '住建机设计与墙的匹配 wfno,wfid为结果墙信息
    Private Sub GetWQJSJWalll(ByVal fno As Integer, ByVal fid As Integer, ByRef wfno As Integer, ByRef wfid As Integer)
        ' Both outputs start at 0 and stay there only if obj is missing. With no match, wfid stays
        ' 0 and wfno keeps the base wall layer number. On a match, wfno is that number plus 1 or 2
        ' for the layer of the hit.
        wfno = 0
        wfid = 0
        Dim fids1() As Integer
        Dim fids2() As Integer
        Dim fids3() As Integer
        Dim obj As CadLib.GraphicsBlock
        obj = CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Exit Sub
        ' Candidates come from layers wfno + 1 and wfno + 2 inside this object's bounding
        ' rectangle, merged by Getfids into fids1.
        wfno = LayerObjectClass.Swalefno(fno, WallClass.MFno)
        fids2 = Nothing
        Dim mbr As New CadLib.MBRVar
        Call LayerObjectClass.GetMbrValue(obj, mbr)
        Call CadObj.GetLayerObj(wfno + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids2, True)
        fids3 = Nothing
        Call CadObj.GetLayerObj(wfno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids3, True)
        fids1 = Nothing
        Call ComponentMath.Getfids(fids2, fids3, fids1)
        If fids1 Is Nothing Then Exit Sub
        Dim aobj As CadLib.GraphicsBlock
        Dim fids() As Integer = Nothing
        Dim arec As New CadLib.GraphyRec
        Dim Maxi As Integer
        Dim Mini As Integer
        Maxi = fids1.Length - 1
        ' Three passes run in priority order, and the first hit ends the search. The first tests
        ' layer wfno + 1 for a wall whose line contains this one or whose arc is parallel. The
        ' second runs the same test on wfno + 2. The last accepts a polyline end lying on this
        ' line.
        For Mini = 0 To Maxi
            aobj = CadObj.GetObjValue(wfno + 1, fids1(Mini), arec)
            If aobj Is Nothing Then Continue For
            If Not LayerObjectClass.IsSameType(obj, aobj) Then Continue For
            ' Records of type 0 are skipped in every pass.
            If arec.type = 0 Then Continue For
            ' A type -1 candidate is never returned itself. When it contains this line, a wall is
            ' sought around its bounding rectangle: first ids on wfno + 1 whose type is neither -1
            ' nor 0, then ids on wfno + 2 of nonzero type.
            If arec.type = -1 Then
                If ComponentMath.IsSamePoint(CType(aobj, CadLib.PolyLineBlock).ps(0), CType(aobj, CadLib.PolyLineBlock).ps(1)) Then Continue For
                If ComponentMath.IsLineCantionLine(CType(aobj, CadLib.PolyLineBlock).ps(0), CType(aobj, CadLib.PolyLineBlock).ps(1), CType(obj, CadLib.PolyLineBlock).ps(0), CType(obj, CadLib.PolyLineBlock).ps(1), False) Then
                    Call LayerObjectClass.GetMbrValue(aobj, mbr)
                    Erase fids
                    Call CadObj.GetLayerObj(wfno + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
                    If fids Is Nothing Then
                        Call CadObj.GetLayerObj(wfno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
                        If fids Is Nothing Then Continue For
                        For i As Integer = 0 To fids.Length - 1
                            Call CadObj.GetRecByfid(wfno, fids(i), arec)
                            If arec.type <> 0 Then
                                wfid = fids(i)
                                wfno = wfno + 2
                                Exit Sub
                            End If
                        Next

                    Else
                        For i As Integer = 0 To fids.Length - 1
                            Call CadObj.GetRecByfid(wfno, fids(i), arec)
                            If arec.type = -1 Or arec.type = 0 Then Continue For
                            wfid = fids(i)
                            wfno = wfno + 1
                            Exit Sub
                        Next
                        Call CadObj.GetLayerObj(wfno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
                        If fids Is Nothing Then Continue For
                        For i As Integer = 0 To fids.Length - 1
                            Call CadObj.GetRecByfid(wfno, fids(i), arec)
                            If arec.type <> 0 Then
                                wfid = fids(i)
                                wfno = wfno + 2
                                Exit Sub
                            End If
                        Next

                    End If
                End If
                ' A type -1 candidate that yields no wall is passed over, whatever its shape.
                Continue For
            End If

            ' The ElseIf runs only when this object is not a polyline, so arcs are matched only
            ' against arc candidates through IsArcParallel.
            If TypeOf obj Is CadLib.PolyLineBlock Then
                If TypeOf aobj Is CadLib.PolyLineBlock Then
                    If ComponentMath.IsSamePoint(CType(aobj, CadLib.PolyLineBlock).ps(0), CType(aobj, CadLib.PolyLineBlock).ps(1)) Then Continue For
                    If ComponentMath.IsLineCantionLine(CType(aobj, CadLib.PolyLineBlock).ps(0), CType(aobj, CadLib.PolyLineBlock).ps(1), CType(obj, CadLib.PolyLineBlock).ps(0), CType(obj, CadLib.PolyLineBlock).ps(1), False) Then
                        wfid = fids1(Mini)
                        wfno = wfno + 1
                        Exit Sub
                    End If
                End If
            ElseIf TypeOf aobj Is CadLib.ArcBlock Then
                If ComponentMath.IsArcParallel(CType(obj, CadLib.ArcBlock), CType(aobj, CadLib.ArcBlock)) Then
                    wfid = fids1(Mini)
                    wfno = wfno + 1
                    Exit Sub
                End If
            End If
        Next
        Maxi = fids1.Length - 1
        For Mini = 0 To Maxi

            ' The second pass reuses the merged ids as ids on layer wfno + 2 and drops the type -1
            ' handling.
            aobj = CadObj.GetObjValue(wfno + 2, fids1(Mini), arec)
            If arec.type = 0 Then Continue For
            If Not LayerObjectClass.IsSameType(obj, aobj) Then Continue For
            If TypeOf obj Is CadLib.PolyLineBlock Then
                If TypeOf aobj Is CadLib.PolyLineBlock Then
                    If ComponentMath.IsSamePoint(CType(aobj, CadLib.PolyLineBlock).ps(0), CType(aobj, CadLib.PolyLineBlock).ps(1)) Then Continue For
                    If ComponentMath.IsLineCantionLine(CType(aobj, CadLib.PolyLineBlock).ps(0), CType(aobj, CadLib.PolyLineBlock).ps(1), CType(obj, CadLib.PolyLineBlock).ps(0), CType(obj, CadLib.PolyLineBlock).ps(1), False) Then
                        wfid = fids1(Mini)
                        wfno = wfno + 2
                        Exit Sub
                    End If
                End If
            ElseIf TypeOf aobj Is CadLib.ArcBlock Then
                If ComponentMath.IsArcParallel(CType(obj, CadLib.ArcBlock), CType(aobj, CadLib.ArcBlock)) Then
                    wfid = fids1(Mini)
                    wfno = wfno + 2
                    Exit Sub
                End If
            End If
        Next

        Dim pt1 As CadLib.PointDouble
        Dim pt2 As CadLib.PointDouble
        Maxi = fids1.Length - 1

        ' In the loosest pass, a polyline matches when either end of the candidate on wfno + 1
        ' lies on it, then the same id on wfno + 2. Arcs repeat the parallel test on both layers.
        For Mini = 0 To Maxi
            aobj = CadObj.GetObjValue(wfno + 1, fids1(Mini), arec)
            If arec.type = 0 Then Continue For

            If Not LayerObjectClass.IsSameType(obj, aobj) Then Continue For
            Call aobj.GetBegEndPoint(pt1, pt2)
            If TypeOf obj Is CadLib.PolyLineBlock Then
                Dim plyOS As CadLib.PointDouble
                Dim plyPid As CadLib.PointDouble
                Call obj.GetBegEndPoint(plyOS, plyPid)
                If ComponentMath.IsOnLine(pt1, plyOS, plyPid) Or ComponentMath.IsOnLine(pt2, plyOS, plyPid) Then
                    wfno = wfno + 1
                    wfid = fids1(Mini)
                    Exit Sub
                End If
                aobj = CadObj.GetObjValue(wfno + 2, fids1(Mini))
                If aobj Is Nothing Then Continue For
                Call aobj.GetBegEndPoint(pt1, pt2)
                If ComponentMath.IsOnLine(pt1, plyOS, plyPid) Or ComponentMath.IsOnLine(pt2, plyOS, plyPid) Then
                    wfno = wfno + 2
                    wfid = fids1(Mini)
                    Exit Sub
                End If
            ElseIf TypeOf aobj Is CadLib.ArcBlock Then

                If ComponentMath.IsArcParallel(CType(obj, CadLib.ArcBlock), CType(aobj, CadLib.ArcBlock)) Then
                    wfid = fids1(Mini)
                    wfno = wfno + 1
                    Exit Sub
                End If
                aobj = CadObj.GetObjValue(wfno + 2, fids1(Mini))
                If aobj Is Nothing Then Continue For
                If ComponentMath.IsArcParallel(CType(obj, CadLib.ArcBlock), CType(aobj, CadLib.ArcBlock)) Then
                    wfid = fids1(Mini)
                    wfno = wfno + 2
                    Exit Sub
                End If
            End If
        Next

    End Sub
End Class
