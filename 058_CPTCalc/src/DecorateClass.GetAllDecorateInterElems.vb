' Finds the elements that intersect a decorate element and sorts them into the class's collection
' fields by their component class name. GetAllDecorateInterElems first reads the decorate's own
' class name to set three flags, then passes them to Intersect.GetAllIntersectElemInBox. Each
' returned element other than the decorate itself is routed: Opening and Room instances by their
' type, and the rest by the name MemoryProperDataClass.GetComponentClassName returns. The
' collection fields are shared with the rest of the partial class and are only appended to here,
' so a second run adds to the entries already there.
Imports System.Windows

Imports Autodesk.Revit.DB


Imports DxfLib
Imports GeometryLib
Imports GeometryLib.XYZUnit
Imports GeometryLib.PlaneUnit
Imports GeometryLib.LineUnit
Imports GeometryLib.LineUnitWithMatrix
Imports GeometryLib.MatrixUnit
Imports RevitDrawComponent
Imports RevitComponent
Imports ElevationLib
Imports Data.Sql

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' The decorate's class name is looked up in doc, but each intersecting element's name is
    ''' looked up in that element's own Document.
    ''' </summary>
    Private Sub GetAllDecorateInterElems(doc As Document, decorate As Element)
        Dim decorateClassName As String = MemoryProperDataClass.GetComponentClassName(decorate, doc, Category.Categor布置项类型)
        Dim isModelInElev As Boolean = False
        ' The three name sets don't overlap, so at most one flag ends up True. For example, a
        ' decorate named Category.Category跳级台 gives False, False, True, and a name matching none
        ' of the sets leaves all three False.
        If decorateClassName = Category.Category灯具卡槽 OrElse
            decorateClassName = Category.Category灯具盒 OrElse
            decorateClassName = Category.Category灯具槽 OrElse
            decorateClassName = Category.Category开关底盒 Then
            isModelInElev = True
        End If
        Dim isModelInPlan As Boolean = False
        If decorateClassName = Category.Category灯具开关面板 OrElse
            decorateClassName = Category.Category灯具开关 Then
            isModelInPlan = True
        End If
        Dim isCrossSectionSolid As Boolean = False
        If decorateClassName = Category.Category跳级台 Then
            isCrossSectionSolid = True
        End If

        ' If the search returns Nothing, the method adds nothing to any collection.
        Dim interElems = Intersect.GetAllIntersectElemInBox(doc, decorate, isModelInElev, isModelInPlan, isCrossSectionSolid)
        If interElems IsNot Nothing Then
            For Each elem In interElems
                ' Ids are compared by IntegerValue so that the decorate is not filed into its own
                ' lists if the box search returns it.
                If elem.Id.IntegerValue <> decorate.Id.IntegerValue Then
                    ' The type checks run before the name lookup, and Continue For makes an
                    ' Opening or Room land in exactly one list without a name being read.
                    If TypeOf elem Is Opening Then
                        colMCD.Add(elem)
                        Continue For
                    End If
                    If TypeOf elem Is Architecture.Room Then
                        colRoom.Add(elem)
                        Continue For
                    End If
                    Dim strElemComponentName As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, Category.Categor布置项类型)
                    ' A name that matches no Case adds the element nowhere. Some cases add to
                    ' several lists. For example, Category.Category上开门柱 goes to colKPole and also
                    ' to colPole, so colPole gathers all three door-post names.
                    Select Case strElemComponentName
                        Case Category.Category上开门柱
                            colKPole.Add(elem)
                            colPole.Add(elem)
                        Case Category.Category左开门柱
                            colGPole.Add(elem)
                            colPole.Add(elem)
                        Case Category.Category右开门柱
                            colQPole.Add(elem)
                            colPole.Add(elem)
                        Case Category.Category立杆上沿
                            colLDMJSJ.Add(elem)
                        ' All the wall-tile groups add to colWallLB, but only the first two also
                        ' add to colWall. Each group then adds to its own list.
                        Case Category.Category墙砖, Category.Category墙砖面砖
                            colWall.Add(elem)
                            colWallLB.Add(elem)
                            colQwall.Add(elem)
                        Case Category.Category墙砖T跳墙转角线, Category.Category墙砖转角 '墙转角
                            colWall.Add(elem)
                            colWallLB.Add(elem)
                            colTwall.Add(elem)
                        Case Category.Category墙砖挤边墙
                            colWallLB.Add(elem)
                            colJBQ.Add(elem)
                        Case Category.Category墙砖端部收口, Category.Category墙砖收边
                            colWallLB.Add(elem)
                        Case Category.Category明床帘导轨, Category.Category门, Category.Category窗, Category.Category门洞
                            colMCD.Add(elem)
                        Case Category.Category墙面包柱, Category.Category飘窗
                            colBayWindow.Add(elem)
                        Case Category.Category灯具卡槽, Category.Category灯具盒
                            colLineDecorate.Add(elem)
                        Case Category.Category灯具槽
                            colTJX.Add(elem)
                            colLineDecorate.Add(elem)
                        Case Category.Category开关底盒
                            colQQ.Add(elem)
                            colLineDecorate.Add(elem)
                        Case Category.Category开孔套板
                            colKTB.Add(elem)
                        Case Category.Category侧墙板
                            colCT.Add(elem)
                        Case Category.Category天窗
                            colFloor.Add(elem)
                        Case Category.Category灯槽, Category.Category梁, Category.Category结构梁, Category.Category过梁
                            ' An element whose Category Id equals -2000151 or -2000123 is dropped
                            ' even though its name matches, and Continue For leaves both girder
                            ' lists untouched. The IsNot Nothing checks stop a null Category from
                            ' throwing.
                            If (elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000151) OrElse (elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000123) Then
                                Continue For
                            End If
                            ' colGirder takes only these four names, while colAllGirder also takes
                            ' Category.Category遮光盒 in the case below.
                            colGirder.Add(elem)
                            colAllGirder.Add(elem)
                        Case Category.Category遮光盒
                            If (elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000151) OrElse (elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000123) Then
                                Continue For
                            End If
                            colAllGirder.Add(elem)
                        Case Category.Category窗帘盒
                            colWMQJ.Add(elem)
                        Case Category.Category上部结构
                            colSBJC.Add(elem)
                        Case Category.Category封裸
                            colFL.Add(elem)
                        Case Category.Category沟槽
                            colTrench.Add(elem)
                        Case Category.Category跳级台
                            colTp.Add(elem)
                        Case Category.Category立杆立杆上沿
                            colLDMQJ.Add(elem)
                        Case Category.Category踏步
                            colStep.Add(elem)
                        Case Category.Category栏杆
                            ' A matching name is not enough here: only Stairs instances are kept,
                            ' and any other element with this name is dropped.
                            If TypeOf elem Is Architecture.Stairs Then
                                colStair.Add(elem)
                            End If
                        Case Category.Category雨搭
                            colRampway.Add(elem)
                        Case Category.Category烟盘
                            ' As with the Stairs check, an element with this name is added only if
                            ' it is a Floor.
                            If TypeOf elem Is Floor Then
                                colYP.Add(elem)
                            End If
                        Case Category.Category烟筒台
                            colTYTG.Add(elem)
                        Case Category.Category烟道
                            colYX.Add(elem)
                        Case Category.Categor栏杆扶手
                            ' Category.Categor栏杆扶手 shares colWallLB with the wall-tile groups and
                            ' also goes to its own colLB.
                            colWallLB.Add(elem)
                            colLB.Add(elem)
                        Case Category.Category钢化搁物架
                            colGL.Add(elem)
                        Case Category.Category油漆收口
                            colYD.Add(elem)
                        Case Category.Category装饰结构柱
                            colZM.Add(elem)
                    End Select
                End If
            Next
        End If
    End Sub
    Sub OrderGirderParam(ByRef girderParam As Collection)

    End Sub

    Private Sub OrderGirderParam(ByRef girderParam As List(Of griderParam1))

    End Sub

End Class
