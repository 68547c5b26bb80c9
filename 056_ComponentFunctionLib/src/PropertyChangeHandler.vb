' Applies one property edit, chosen by a parameter name and a new text value, to a batch of Revit
' elements inside a single transaction. A caller fills the handler's element list, value and name,
' reaches the handler and its ExternalEvent through PropertyClass's shared fields, and raises the
' event; Revit then calls Execute in API context. Execute branches on the name. Height names take
' millimetres, the highest top of overlapping nearby elements, or an offset from the element's
' level. Other names are written to walls, floors, element types or instances through library
' helpers. Any exception rolls the whole batch back and shows its message, and the name is cleared
' after every run.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports GraphicsMathLib

''' <summary>
''' Shared holders that let property-editing code reach the single handler instance and the
''' ExternalEvent that runs it.
''' </summary>
Public Class PropertyClass
    Public Shared m_Handler As PropertyChangeHandler
    Public Shared m_ExEvent As ExternalEvent
End Class

''' <summary>
''' Its three public fields make up the whole request and must be set before the event is raised;
''' only m_ParamName is cleared after each run, so the element list and the value carry over into
''' the next run.
''' </summary>
Public Class PropertyChangeHandler
    Implements IExternalEventHandler
    ''' <summary>
    ''' Elements to edit; every branch loops over this list, so an empty list makes Execute change
    ''' nothing and still commit an empty transaction.
    ''' </summary>
    Public m_Elems As List(Of Element) = New List(Of Element)
    ''' <summary>
    ''' Raw editor text; the height branches need it to be numeric or one of the keyword forms,
    ''' while the general setters receive it unchanged.
    ''' </summary>
    Public m_valueAfter As String = Nothing
    Public m_ParamName As String = ""
    ''' <summary>
    ''' All writes share one transaction, so an exception on any element undoes the edits already
    ''' made to the earlier ones.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        Dim tran As Transaction = New Transaction(doc, "cscs")
        tran.Start()
        Try
            ' The name decides how the value is read; any name not listed falls to Case Else and
            ' is written as-is on each instance.
            Select Case m_ParamName
                Case "顶高度", "底高度", "顶标高", "底标高", "起点顶高度", "终点顶高度", "起点顶标高", "终点顶标高"
                    ' A plain number is taken as millimetres. CDbl reads the number and
                    ' CInt rounds it, so "1200.6" becomes 1201.
                    If IsNumeric(m_valueAfter) Then
                        For Each elem1 As Element In m_Elems
                            RevitElemParamClass.SetElemHeightValue(doc, elem1, m_ParamName, CInt(CDbl(m_valueAfter)))
                        Next
                    ElseIf m_valueAfter = "同板顶" OrElse m_valueAfter = "随板顶" Then
                        '设定为同板顶的时候，按照如下逻辑来进行
                        '1、获取设计高程的信息
                        '2、得到精确值误差为0.1 的时候，则进行赋值
                        '2、确定龙骨的范围，获取所有的Floor（根据逻辑要求来判断，不一定是楼板，也有可能是找墙）
                        For Each elem2 As Element In m_Elems
                            '获取楼板对象
                            Dim listFloor1 As CurveArray = New CurveArray()
                            Dim listFloor2 As CurveArray = New CurveArray()
                            ' The first face from GetUFaceFromInstance1 and its first edge loop
                            ' form the element's outline; an element without such a face is
                            ' skipped.
                            Dim ufaceLis As List(Of Face) = GeometryClass.GetUFaceFromInstance1(doc, app.Application, elem2)
                            If ufaceLis.Count <> 0 Then
                                listFloor1 = GeometryClass.EdgeArrToCurveArr(ufaceLis(0).EdgeLoops(0))
                            Else
                                Continue For
                            End If
                            ' GetCloseCurveArr must yield at least one closed loop; the first loop
                            ' is turned into line and arc objects and built into cadRec1, the
                            ' shape every candidate is compared against.
                            Dim cCurArrList As CurveArrArray = GeometryMath.GetCloseCurveArr(listFloor1, True)
                            If cCurArrList.Size = 0 Then
                                Continue For
                            End If
                            listFloor2 = cCurArrList(0)

                            Dim curveArrLis3 As Collection = PublicClass.TransformCurveArrayToLineArcCollection(listFloor2)
                            If curveArrLis3 Is Nothing OrElse curveArrLis3.Count = 0 Then
                                Continue For
                            End If

                            Dim cadRec1 As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetGraphyByObjCol(curveArrLis3, cadRec1)

                            '获取龙骨底（板顶的设计高程）
                            Dim height1 As Double = 0
                            ' The search box keeps the element's plan extent from its bounding box
                            ' in its owner view and reaches 6.5616798 feet (2000 mm at 304.8 mm
                            ' per foot) above and below its level's elevation; an element with no
                            ' level or no box is skipped.
                            Dim level1 As Level = doc.GetElement(elem2.LevelId)
                            Dim highTempe1 As IList(Of Element) = Nothing
                            '使用Filter过滤来进行
                            '获取包围盒，检验是否在包围盒中
                            Dim eleBox1 As BoundingBoxXYZ = elem2.BoundingBox(doc.GetElement(elem2.OwnerViewId))
                            If level1 Is Nothing OrElse eleBox1 Is Nothing Then Continue For
                            Dim minPoi As XYZ = New XYZ(eleBox1.Min.X, eleBox1.Min.Y, level1.Elevation - 6.5616798)
                            Dim maxPiot As XYZ = New XYZ(eleBox1.Max.X, eleBox1.Max.Y, level1.Elevation + 6.5616798)
                            Dim otlin As BoundingBoxXYZ = New BoundingBoxXYZ()
                            otlin.Min = minPoi
                            otlin.Max = maxPiot
                            Dim fiterBox As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(otlin.Min, otlin.Max))
                            highTempe1 = New List(Of Element)
                            Dim fitCollect As FilteredElementCollector = New FilteredElementCollector(doc).WherePasses(fiterBox)
                            Dim fitList As IList(Of Element) = fitCollect.ToElements()
                            ' A candidate is kept only when its category id is one of the four
                            ' listed and the given built-in parameter is at least 80/304.8 feet,
                            ' that is 80 mm; for the last category the parameter is read from the
                            ' element type. If the parameter is missing, the candidate is skipped.
                            For Each elemE As Element In fitList
                                If elemE.Category IsNot Nothing Then
                                    Select Case elemE.Category.Id.IntegerValue
                                        Case -2001300, -2000032
                                            Dim param1 As Parameter = elemE.get_Parameter(CType(-1001900, BuiltInParameter))
                                            If param1 Is Nothing Then Continue For
                                            Dim valueE1 As Double = param1.AsDouble()
                                            If valueE1 >= 80 / 304.8 Then highTempe1.Add(elemE)
                                        Case -2000035
                                            Dim param1 As Parameter = elemE.get_Parameter(CType(-1001601, BuiltInParameter))
                                            If param1 Is Nothing Then Continue For
                                            Dim valueE1 As Double = param1.AsDouble()
                                            If valueE1 >= 80 / 304.8 Then highTempe1.Add(elemE)
                                        Case -2000038
                                            Dim typeE As Element = doc.GetElement(elemE.GetTypeId())
                                            Dim param1 As Parameter = typeE.get_Parameter(CType(-1002206, BuiltInParameter))
                                            If param1 Is Nothing Then Continue For
                                            Dim valueE1 As Double = param1.AsDouble()
                                            If valueE1 >= 80 / 304.8 Then highTempe1.Add(elemE)
                                    End Select
                                End If
                            Next
                            If highTempe1 IsNot Nothing AndAlso highTempe1.Count > 0 Then
                                '获取高度的板出来，然后获取顶标高
                                Dim dtopv1 As Double = -9999
                                Dim bChangeV1 As Boolean = False
                                For Each tempF As Element In highTempe1
                                    ' The value written is the top that GetFloorElevation returns
                                    ' with argument 1; each edge loop of the first face from
                                    ' GetDFaceFromInstance1 is tested for overlap on its own.
                                    Dim topValue As Double = GeometryClass.GetFloorElevation(doc, tempF, 1)
                                    Dim tempV As Double = topValue
                                    Dim vlistD As List(Of Face) = GeometryClass.GetDFaceFromInstance1(doc, app.Application, tempF)
                                    If vlistD.Count <> 0 Then
                                        For Each loop1 As EdgeArray In vlistD(0).EdgeLoops
                                            '计算面积的交集，超过了就变成
                                            Dim edgeArrLis As Collection = Nothing
                                            Dim curveArrLis As CadLib.GraphicsBlock = Nothing
                                            edgeArrLis = PublicClass.TransformEdgeArrayToLineArcCollection(loop1)
                                            Graphics2DLib.Graphics2D.GetGraphyByObjCol(edgeArrLis, curveArrLis)
                                            If edgeArrLis Is Nothing OrElse edgeArrLis.Count = 0 Then
                                                Continue For
                                            Else
                                                If curveArrLis Is Nothing Then Continue For
                                                Dim cutrecLis1 As CadLib.GraphicsBlock() = Nothing
                                                ' A loop qualifies when its overlap with cadRec1
                                                ' covers more than 10% of either shape. For example,
                                                ' an element area of 10, a loop area of 200 and an
                                                ' overlap of 1.5 pass, because 1.5 > 1.0, even
                                                ' though 1.5 is below 20.
                                                GraphicsMathLib.OverlayClass.GetOverGraphy(CadObj, curveArrLis, cadRec1, cutrecLis1)
                                                If cutrecLis1 Is Nothing Then Continue For
                                                '遍历cutrecLis1
                                                Dim sumAreaV As Double = 0
                                                For Each s1 As GraphicsBlock In cutrecLis1
                                                    sumAreaV += s1.CalcArea()
                                                Next
                                                If sumAreaV > cadRec1.CalcArea() * 0.1 OrElse sumAreaV > curveArrLis.CalcArea() * 0.1 Then
                                                    bChangeV1 = True
                                                    If tempV > dtopv1 Then
                                                        height1 = topValue
                                                        dtopv1 = tempV
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                                '获取到顶标高出来，然后开始设置参数出来
                                If bChangeV1 Then
                                    ' Feet are converted to millimetres, 2 is added and CInt
                                    ' rounds the result: a top of 3.0 ft gives 914.4 + 2 = 916.4,
                                    ' written as 916. An element with no qualifying overlap keeps
                                    ' its old value.
                                    RevitElemParamClass.SetElemHeightValue(doc, elem2, m_ParamName, CInt(height1 * 304.8 + 2))
                                End If
                            End If
                        Next
                    ElseIf m_valueAfter.Contains("层底标高") Then
                        ' The level elevation is in feet; the number after the keyword is read as
                        ' millimetres, converted to feet, added or subtracted, and the sum is
                        ' converted back to millimetres.
                        For Each elem1 As Element In m_Elems
                            Dim levelE As Level = doc.GetElement(elem1.LevelId)
                            Dim valueE As Double = levelE.Elevation
                            '当输入 +N 或者是 -N 的时候，则进行组合为标高+N的模式
                            If m_valueAfter.Contains("层底标高+") Then
                                ' Example: a level at 3000 mm with the value "层底标高+150" leaves
                                ' "150", so 3000 + 150 = 3150 is written. A non-numeric remainder,
                                ' or the keyword with no sign after it, writes nothing.
                                Dim tempSS As String = m_valueAfter.Replace("层底标高+", "")
                                If IsNumeric(tempSS) Then
                                    Dim tempV1 As Double = CDbl(tempSS)
                                    valueE += tempV1 / 304.8
                                    RevitElemParamClass.SetElemHeightValue(doc, elem1, m_ParamName, CInt(valueE * 304.8))
                                End If
                            ElseIf m_valueAfter.Contains("层底标高-") Then
                                Dim tempSS As String = m_valueAfter.Replace("层底标高-", "")
                                If IsNumeric(tempSS) Then
                                    Dim tempV1 As Double = CDbl(tempSS)
                                    valueE -= tempV1 / 304.8
                                    RevitElemParamClass.SetElemHeightValue(doc, elem1, m_ParamName, CInt(valueE * 304.8))
                                End If
                            End If
                        Next
                    End If
                ' Only Wall instances are changed here, and only Floor instances under "面高度";
                ' other selected elements are passed over.
                Case "高度"
                    If IsNumeric(m_valueAfter) Then
                        For Each elem1 As Element In m_Elems
                            Dim wall1 As Wall = TryCast(elem1, Wall)
                            If wall1 IsNot Nothing Then
                                RevitElemParamClass.SetWallHeight(wall1, CInt(CDbl(m_valueAfter)))
                            End If
                        Next
                    End If
                Case "面高度"
                    If IsNumeric(m_valueAfter) Then
                        For Each elem1 As Element In m_Elems
                            Dim floor1 As Floor = TryCast(elem1, Floor)
                            If floor1 IsNot Nothing Then
                                RevitElemParamClass.SetDecorateFloorMHeight(doc, floor1, CInt(CDbl(m_valueAfter)))
                            End If
                        Next
                    End If
                Case "厚度", "框厚"
                    ' Negative values are refused, but the test uses the rounded value, so -0.4
                    ' rounds to 0, passes, and "0" is written.
                    If IsNumeric(m_valueAfter) AndAlso Not CInt(CDbl(m_valueAfter)) < 0 Then
                        For Each elem1 As Element In m_Elems
                            ' An element whose "构件类型" property reads "天棚" gets the value on the
                            ' instance; every other element gets it on its type, which changes
                            ' every instance of that type.
                            If RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem1, "构件类型", doc) = "天棚" Then
                                '它是天棚的时候，则设置天棚实例的属性参数的值
                                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elem1, m_ParamName, CInt(CDbl(m_valueAfter)).ToString(), doc)
                            Else
                                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(doc.GetElement(elem1.GetTypeId()), m_ParamName, CInt(CDbl(m_valueAfter)).ToString(), doc)
                            End If
                        Next
                    End If
                ' For this name and the next three, "随工程设置" only sets the matching "…随工程" flag to
                ' "是"; any other value sets the flag to "否" and then writes the value itself.
                Case "强度"
                    If m_valueAfter = "随工程设置" Then
                        Dim val1 As String = ""
                        Dim val2 As String = ""
                        Dim val3 As String = ""
                        For Each elemM As Element In m_Elems
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "强度随工程", "是", doc)
                        Next
                    Else
                        For Each elemM As Element In m_Elems
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "强度随工程", "否", doc)
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "强度", m_valueAfter, doc)
                        Next
                    End If
                Case "密实性"
                    If m_valueAfter = "随工程设置" Then
                        Dim val1 As String = ""
                        Dim val2 As String = ""
                        Dim val3 As String = ""
                        For Each elemM As Element In m_Elems
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "密实性随工程", "是", doc)
                        Next
                    Else
                        For Each elemM As Element In m_Elems
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "密实性随工程", "否", doc)
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "密实性", m_valueAfter, doc)
                        Next
                    End If
                Case "砼类型"
                    If m_valueAfter = "随工程设置" Then
                        Dim val1 As String = ""
                        Dim val2 As String = ""
                        Dim val3 As String = ""
                        For Each elemM As Element In m_Elems
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "砼类型随工程", "是", doc)
                        Next
                    Else
                        For Each elemM As Element In m_Elems
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "砼类型随工程", "否", doc)
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "砼类型", m_valueAfter, doc)
                        Next
                    End If
                Case "抗渗等级"
                    If m_valueAfter = "随工程设置" Then
                        For Each elemM As Element In m_Elems
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "抗渗等级随工程", "是", doc)
                        Next
                    Else
                        For Each elemM As Element In m_Elems
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "抗渗等级随工程", "否", doc)
                            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, "抗渗等级", m_valueAfter, doc)
                        Next
                    End If
                ' Always written on the element type, so every instance sharing that type takes
                ' the new value; the text is not checked.
                Case "每延米重量系数"  '这个属性是按照构件类型的值来进行
                    For Each elemM As Element In m_Elems
                        RevitLibIxreVik.RevitDBOClass.SetPropertyValue(doc.GetElement(elemM.GetTypeId()), m_ParamName, m_valueAfter, doc)
                    Next
                Case Else
                    ' Any other name is written as-is on each instance through SetPropertyValue.
                    For Each elemM As Element In m_Elems
                        RevitLibIxreVik.RevitDBOClass.SetPropertyValue(elemM, m_ParamName, m_valueAfter, doc)
                    Next
            End Select
        Catch ex As Exception
            ' Rolling back leaves the transaction in a state other than Started, so the commit in
            ' Finally is skipped.
            If tran.GetStatus() = TransactionStatus.Started Then tran.RollBack()
            TaskDialog.Show(GetName(), ex.Message)
        Finally
            ' Cleared on success and on failure alike, so a later raise must set the name again;
            ' otherwise the empty name falls to Case Else.
            m_ParamName = ""
            ' The commit sits in Finally and runs only when the batch was not rolled back.
            If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()
        End Try

    End Sub

    ''' <summary>
    ''' Name Revit reports for this handler; Execute also uses it as the title of the error dialog.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

End Class
