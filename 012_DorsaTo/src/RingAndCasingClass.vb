' Creates three shared instance parameters on pipes, then fills them with counts derived from the
' floors and levels each sloped pipe passes through. Init calls SetDefinition for each parameter
' before opening its own transaction, because every SetDefinition call starts its own transaction
' and Revit allows only one open transaction at a time. For each pipe, a cylinder matching the
' pipe is intersected with floor solids, and the pipe's end elevations are compared with the
' levels. Both passes add to the same three counters, which are then written as text.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports AZCommInit
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports ElevationLib

Public Class RingAndCasingClass


    ''' <summary>
    ''' 创建共享参数
    ''' </summary>
    Public Sub Init()
        SetDefinition("阻火圈", New Guid("12825E29-B0C2-41E1-803E-D3EA797BDA6F"), {BuiltInCategory.OST_PipeCurves}, True)
        SetDefinition("套管", New Guid("E88CDB75-09DC-42FB-AB7C-9D9A4C2EE0F6"), {BuiltInCategory.OST_PipeCurves}, True)
        SetDefinition("防水套管", New Guid("3D7BBFC1-7704-4058-A071-2F07887E7379"), {BuiltInCategory.OST_PipeCurves}, True)

        Dim pipes As List(Of Element) = CommInit.PropertyOperate.GetElementByTypeName("管道")

        Dim FloorIds As List(Of ElementId) = New FilteredElementCollector(PubModule.m_doc).OfClass(GetType(Floor)).ToElementIds().ToList()
        '获取所有楼层的标高

        Dim Elevates As List(Of Element) = New FilteredElementCollector(PubModule.m_doc).OfClass(GetType(Level)).ToElements()
        Dim trans = New Transaction(PubModule.m_doc, "Add Parameter")
        trans.Start()

        For Each pp In pipes
            Try
                If Not pp.Name.Contains("排水") AndAlso Not pp.Name.Contains("雨水") Then
                    Continue For
                End If

                Dim pipeCurve = GeometryGraphy.GetLocationCurve(pp)

                If pipeCurve Is Nothing Then
                    Continue For
                End If
                ' Pipes whose ends differ in Z by under 0.01 count as horizontal and are skipped.
                If Math.Abs(pipeCurve.GetEndPoint(0).Z - pipeCurve.GetEndPoint(1).Z) < 0.01 Then
                    '平管
                    Continue For
                End If

                Dim diaParam = pp.Parameter(CType(-1140238, BuiltInParameter))
                If diaParam Is Nothing Then
                    Continue For
                End If
                Dim diaMeter = diaParam.AsDouble / 2
                ' The cast to Line throws for any other curve kind, and the outer Try then skips
                ' the pipe; half the parameter value above is the circle's radius.
                Dim pl = RevitVersionClass.NewPlane(CType(pipeCurve, Line).Direction, pipeCurve.GetEndPoint(0))

                Dim curarr As CurveArray = New CurveArray()
                Dim arc1 = Arc.Create(pl, diaMeter, 0.00, Math.PI)
                Dim arc2 = Arc.Create(pl, diaMeter, Math.PI, 2 * Math.PI)

                curarr.Append(arc1)
                curarr.Append(arc2)
                Dim curLoop = New CurveLoop()
                For Each cur As Curve In curarr
                    curLoop.Append(cur)
                Next
                Dim loopList = New List(Of CurveLoop)()
                loopList.Add(curLoop)

                ' Two half arcs close one circle, which is extruded along the pipe for its full
                ' length to give a cylinder occupying the pipe.
                Dim soli = GeometryCreationUtilities.CreateExtrusionGeometry(loopList, CType(pipeCurve, Line).Direction, pipeCurve.Length)

                '过楼板
                Dim FloorElements = New List(Of Element)()
                RevitIntersectClass.GetElementByInteserct(PubModule.m_doc, soli, FloorElements, FloorIds)

                Dim coveNum As Integer = 0, casenum = 0, waterPerNum = 0

                '计算楼板的阻火圈个数
                For Each ii In FloorElements
                    Dim hh = Math.Round(MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, ii), 3, MidpointRounding.AwayFromZero)

                    Dim cureFloorV = Math.PI * (diaMeter ^ 2) * hh / 304.8
                    Try
                        Dim soddd = GeometryGraphy.GetSolid(ii)
                        Dim ss = BooleanOperationsUtils.ExecuteBooleanOperation(soli, soddd, BooleanOperationsType.Intersect)

                        If ss IsNot Nothing Then
                            Dim isInRFloor = False
                            For Each lvl As Level In Elevates
                                ' The intersection's Z range is the box Min/Max shifted by the box
                                ' transform origin; a floor whose range contains a level elevation
                                ' (0.0003 tolerance) is left to the level pass below.
                                If (ss.GetBoundingBox().Min + ss.GetBoundingBox().Transform.Origin).Z - 0.0003 <= lvl.Elevation AndAlso lvl.Elevation <= (ss.GetBoundingBox().Max + ss.GetBoundingBox().Transform.Origin).Z + 0.0003 Then
                                    '说明在层底下
                                    isInRFloor = True
                                    Exit For
                                End If
                            Next

                            If Not isInRFloor Then
                                ' Counts one ring and one casing only when the intersection volume
                                ' is close to the expected cylinder volume for this floor
                                ' thickness, with the scaled difference under 10.
                                If Math.Abs(cureFloorV - ss.Volume) * 28316846.592000004 / 1000 < 10 Then
                                    coveNum += 1
                                    casenum += 1
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next

                '用坐标点判断是否过层

                Dim StartPoint = pipeCurve.GetEndPoint(0)
                Dim EndPoint = pipeCurve.GetEndPoint(1)

                If StartPoint.Z > EndPoint.Z Then
                    Dim nn = StartPoint
                    StartPoint = EndPoint
                    EndPoint = nn
                End If
                For Each lvl As Level In Elevates
                    ' With the lower end first, each level between the end elevations adds a ring,
                    ' plus a waterproof casing if its name contains RF and a casing otherwise.
                    ' E.g. a pipe from Z 0 to 12 with levels at 0, 10 and RF at 12 gives 3 rings,
                    ' 2 casings and 1 waterproof casing.
                    If StartPoint.Z - 0.0003 <= lvl.Elevation AndAlso lvl.Elevation <= EndPoint.Z + 0.0003 Then

                        If lvl.Name.Contains("RF") Then
                            '过顶层
                            coveNum += 1
                            waterPerNum += 1
                        Else
                            coveNum += 1
                            casenum += 1

                        End If
                    End If
                Next

                ' A failure while writing is swallowed by the outer Catch, which keeps the values
                ' already set and moves to the next pipe under the same transaction.
                For Each pppp As Parameter In pp.Parameters


                    If pppp.Definition.Name = "阻火圈" Then

                        pppp.Set(coveNum.ToString)
                    ElseIf pppp.Definition.Name = "套管" Then
                        pppp.Set(casenum.ToString)
                    ElseIf pppp.Definition.Name = "防水套管" Then
                        pppp.Set(waterPerNum.ToString)


                    End If

                Next


            Catch ex As Exception

            End Try


        Next
        trans.Commit()
        MsgBox("计算完成", MsgBoxStyle.OkOnly, "提示")
    End Sub

    ''' <summary>
    ''' InOrOut becomes UserModifiable; the parameter lands in group 阻火圈、套管、防水套管 and is bound per
    ''' instance.
    ''' </summary>
    Public Sub SetDefinition(ByVal parametername As String, ByVal Guid As Guid, ByVal builtInCategorys As IList(Of BuiltInCategory), ByVal InOrOut As Boolean)
        Dim trans = New Transaction(PubModule.m_doc, "Create Parameter")
        trans.Start()
        '创建共享参数
        Dim sw As IO.StreamWriter
        ' CreateText empties or creates RevitParameters.txt beside the add-in assembly, so each
        ' call points the application at a fresh, empty shared parameter file.
        sw = IO.File.CreateText(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\RevitParameters.txt")
        sw.Close()


        PubModule.m_app.SharedParametersFilename = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\RevitParameters.txt"
        Dim defintionFile = PubModule.m_app.OpenSharedParameterFile()
        If defintionFile Is Nothing Then
            MsgBox("打开失败。", MsgBoxStyle.OkOnly, "提示")
            trans.RollBack()
            Exit Sub
        End If

        Dim theDefGrps = defintionFile.Groups
        Dim aa = theDefGrps.ToList()
        Dim group = theDefGrps("阻火圈、套管、防水套管")
        If group Is Nothing Then
            group = theDefGrps.Create("阻火圈、套管、防水套管")
        End If


        ' aa was captured before the group above was possibly created; if any of its groups
        ' already defines parametername, the method returns without creating a definition.
        If aa.Count > 0 Then
            For Each defg In aa
                Dim defin = defg.Definitions(parametername)
                If defin IsNot Nothing Then

                    Exit Sub
                End If
            Next
        End If
        Dim dd = RevitVersionClass.ExternalDefinitionCreationOptions(parametername)
        dd.GUID = Guid

        dd.UserModifiable = InOrOut
        Dim def = group.Definitions.Create(dd)


        Dim catset = New CategorySet()
        For Each bb In builtInCategorys
            Dim ss = New FilteredElementCollector(PubModule.m_doc).OfCategory(bb).ToElements().ToList()
            ' Only categories with at least one element in the document join the binding; if none
            ' qualify, the set stays empty.
            If ss.Count > 0 Then
                catset.Insert(PubModule.m_doc.Settings.Categories(bb))
            End If

        Next


        Dim insertBinding As Binding = New InstanceBinding(catset)
        PubModule.m_doc.ParameterBindings.Insert(def, insertBinding, CType(-5000123, BuiltInParameterGroup))
        trans.Commit()
    End Sub
End Class
