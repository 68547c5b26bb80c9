' Sorts every element that intersects a wall's box into the class's shared element lists so that
' later code can process each group by kind. Openings and stairs landings are recognised by their
' Revit type. Every other element is routed by the component class name that MemoryProperDataClass
' returns. One element can land in several lists, and nothing here clears the lists, so repeated
' calls keep appending.
Imports Autodesk.Revit.DB
Imports System.Collections.ObjectModel
Imports ElevationLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Fills the lists for one wall. The wall's own Document is used for the search, and each
    ''' element's own Document is used for the name lookup.
    ''' </summary>
    Private Sub GetAllWallInterElems(ByVal doc As Document, ByVal wall As Element)
        Dim colElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(wall.Document, wall, False, False, False)
        ' A Nothing result means there is nothing to sort, so all lists stay as they were.
        If colElems Is Nothing Then Exit Sub
        For Each elem As Element In colElems
            ' The search can return the wall itself, so it is skipped by comparing integer ids.
            If elem.Id.IntegerValue = wall.Id.IntegerValue Then Continue For
            ' Openings are tested before the name lookup, so their class name is never consulted,
            ' and each one is counted both as a door slot and as a hole.
            If TypeOf elem Is Opening Then
                colMCD.Add(elem) '墙门槽
                colHole.Add(elem) '墙孔
                Continue For
            End If
            If TypeOf elem Is Architecture.StairsLanding Then
                colStairsLanding.Add(elem)
                Continue For
            End If
            ' Names not matched by any Case are dropped silently. Shared lists collect several
            ' kinds, e.g. CK1 goes to colKPole, colPole and colKQPole, while GK1 goes only to
            ' colPole and colGPole.
            Select Case MemoryProperDataClass.GetComponentClassName(elem, elem.Document)
                Case "CK1"
                    colKPole.Add(elem) '空立杆
                    colPole.Add(elem) '立杆
                    colKQPole.Add(elem) 'KQ立杆
                Case "GK1"
                    colPole.Add(elem) '立杆
                    colGPole.Add(elem) '管立杆
                Case "QK1"
                    colQPole.Add(elem) '槽钢立杆
                    colPole.Add(elem) '立杆
                    colKQPole.Add(elem) 'KQ立杆
                Case "ZN1"
                    colFloor.Add(elem) '楼板
                Case "ZP1"
                    colWall.Add(elem) '墙件
                Case "P1"
                    colWall.Add(elem) '墙件
                    colMQ.Add(elem)
                Case "GTS1"
                    colJBQ.Add(elem) '中梃活动件
                    colWall.Add(elem) '墙件
                Case "Q1", "Q2"
                    colQwall.Add(elem) '墙件
                    colWall.Add(elem) '墙件
                Case "NY1", "NY2"
                    colWall.Add(elem)
                    colTwall.Add(elem) '门槛墙
                Case "ZQ01"
                    ' A ZQ01 element whose category id is -2000123 is excluded from every list.
                    ' One with no category still goes to colGirder.
                    If elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000123 Then
                        Continue For
                    End If
                    colGirder.Add(elem) '梁
                Case "CT1"
                    colCT.Add(elem) '触头
                    colQFGC.Add(elem) '柔性盒子
                Case "GL1"
                    colQFGC.Add(elem) '柔性盒子
                    colGL.Add(elem) '高梁
                Case "QL1"
                    colQFGC.Add(elem) '柔性盒子
                    colQL.Add(elem) '矮梁
                Case "FL1"
                    colQFGC.Add(elem) '柔性盒子
                    colFL.Add(elem) '钢梁
                Case "LB1"
                    colLB.Add(elem) '镂空弧形梁柱
                    ' LB1 elements are split by comparing ElementIds with curEle. For example,
                    ' with curEle at 100, an element with id 150 goes to colLB1, while 80 goes to
                    ' colLB2 (so does an equal id).
                    If curEle.Id < elem.Id Then
                        colLB1.Add(elem)
                    Else
                        colLB2.Add(elem)
                    End If
                Case "HJD" '厚件
                    colHJD.Add(elem) '厚件
                Case "TYTG1"
                    colTYTG.Add(elem) '态阴通过
                Case "MCK1"
                    colMCD.Add(elem) '墙门槽
                    colMC.Add(elem)
                Case "KD1"
                    colHole.Add(elem) '墙孔
                    colMCD.Add(elem) '墙门槽
                Case "DTJB1"
                    colDTJB.Add(elem)
                Case "WQM1"
                    colWQM.Add(elem) '虚遮门
                Case "MQ1"
                    colMtj.Add(elem) '无框玻璃门
                Case "YX1"
                    colYX.Add(elem) '隐形
                Case "LJY"
                    colLJY.Add(elem) '连接杆
                Case "BJY"
                    colBJY.Add(elem) '遍及杆
                Case "XG1"
                    colXG.Add(elem) '洞口
                Case "ZD01"
                    colZD.Add(elem) '转动
                Case "DLJC"
                    colDLJC.Add(elem) '电梯井道
                Case "JSJ1"
                    colJSJ.Add(elem) '机器间
                Case "JCL1"
                    colJCL.Add(elem) '机房楼梯
                ' HXWD shares colDLJC with DLJC, so later code cannot tell the two apart.
                Case "HXWD"
                    colDLJC.Add(elem) '电梯井道
                Case "TXJC1"
                    colTXJC.Add(elem) '坡道提升机井道
                Case "SBJC"
                    colSBJC.Add(elem) '设备检查井道
                Case "ZM1"
                    colZM.Add(elem) '转门
                Case "RF_Qingx"
                    ' GetRFQ distributes this element itself between the two lists it is given, so
                    ' nothing is added here.
                    GetRFQ(elem, colRFQPole, colRFQGirder)
                    Continue For
                ' Each of the remaining names maps to exactly one list.
                Case "TB1"
                    colStairs.Add(elem)
                Case "ZZ1"
                    colYZZ.Add(elem)
                Case "L11"
                    colYZL.Add(elem)
                Case "Q11"
                    colYZQ.Add(elem)
                Case "NEQ11"
                    colYZNEQ.Add(elem)
                Case "BB1"
                    colYZB.Add(elem)
                Case "YTB11"
                    colYZYTB.Add(elem)
                Case "KTB11"
                    colYZKTB.Add(elem)
                Case "LT11"
                    colYZLT.Add(elem)
            End Select
        Next
    End Sub
End Class
