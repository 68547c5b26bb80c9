' Provides helper routines for a Revit bridge and road add-in, mostly working on the project
' Document held in doc. They cover family handling, curve extraction, closed profile loops,
' parameter reading, and station and numeric-text handling. CreateThreeLine shows the main family
' pipeline: GetFamilyDocument opens a template, CreatehermiteSpline draws point curves into it,
' and RevitDocLoadFamily first deletes same-named families in a committed transaction and then
' calls LoadFamily. GetProfileSweepLines chains loose profile curves with SortCurves, maps them
' onto a plane from GetProfilePlane, and closes them through GetRotationCurveLoop and
' GetCurveOnPlane. StartStation is the one shared value, an offset subtracted by
' ConvertPileMarkerToMeters.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RevitLibIxreVik
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports RevitapiLib.RevitGeometryGjLib
Imports Autodesk.Revit.DB.Architecture
Imports DevExpress.XtraGrid
Public Class RoadCommonClass
    ''' <summary>
    ''' Offset subtracted by ConvertPileMarkerToMeters after being multiplied by 1000, so it is
    ''' given in the same unit as the part after "+". LC2String does not add it back, so a station
    ''' converted there and back only keeps its text when this is 0.
    ''' </summary>
    Public Shared StartStation As Double = 0
    ''' <summary>
    ''' A station needs a leading K, digits, "+", one to three digits and an optional tail. For
    ''' example, "K12+345.678" and "K0+5" match, and "12+345" does not. Because the dot in the tail
    ''' is optional, "K1+2345" also matches: "234" fills the three digits and "5" forms the tail.
    ''' </summary>
    Private Shared pattern As String = "^K\d{1,}\+\d{1,3}(\.?\d{1,})?$"

    ''' <summary>
    ''' 深度复制,IClone方式
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="list"></param>
    ''' <returns></returns>
    Public Shared Function DeepCopy(Of T As ICloneable)(list As IEnumerable(Of T)) As List(Of T)
        ' Each element's Clone result is cast back to T. Enumerable.Cast throws
        ' InvalidCastException if a Clone returns another type.
        Dim newList = list.Select(Function(x) x.Clone()).Cast(Of T).ToList()
        Return newList
    End Function
    ''' <summary>
    ''' 事物开始前注册错误处理事物
    ''' </summary>
    ''' <param name="failureHandler"></param>
    ''' <param name="transaction"></param>
    Public Shared Sub SetFailedHandlerBeforeTransaction(ByVal failureHandler As IFailuresPreprocessor, ByVal transaction As Transaction)
        ' The options are read from the transaction, given the preprocessor and written back.
        ' Callers in this class do this before Start, so the preprocessor is in place for every
        ' failure the transaction raises.
        Dim failureHandlingOptions As FailureHandlingOptions = transaction.GetFailureHandlingOptions()
        failureHandlingOptions.SetFailuresPreprocessor(failureHandler)
        transaction.SetFailureHandlingOptions(failureHandlingOptions)
    End Sub
    ''' <summary>
    ''' 通过图形显示线
    ''' </summary>
    ''' <param name="graps"></param>
    Public Shared Sub DrawCurveByCad(graps As List(Of CadLib.GraphicsBlock))
        ' Nothing or an empty list returns without opening the dialog.
        If graps Is Nothing OrElse graps.Count = 0 Then
            Exit Sub
        End If
        ' The array grows one slot per block. With three blocks its length goes 1, 2, 3, and each
        ' block lands in the last slot, so the order of graps is kept.
        Dim arrLine() As CadLib.GraphicsBlock = Nothing
        For Each graps1 In graps
            If arrLine Is Nothing Then
                ReDim arrLine(0)
            Else
                ReDim Preserve arrLine(arrLine.Length)
            End If
            arrLine(arrLine.Length - 1) = graps1
        Next
        ' The dialog is modal, so this call blocks until the user closes it.
        Dim drw As New FuncIxreVik.DrawGraphydlg
        drw.graphys = arrLine
        drw.ShowDialog()
    End Sub
    ''' <summary>
    ''' 删除同名族
    ''' </summary>
    ''' <param name="name"></param>
    Public Shared Sub DeleteFamilyBySameName(name As String)
        ' Trimming lets padded names match, but the comparison below is still exact and
        ' case-sensitive. This deletes from doc, so the caller must already have a transaction
        ' open on doc, as RevitDocLoadFamily does.
        name = name.Trim
        '删除数据库中已有的族
        Dim coll As FilteredElementCollector
        coll = New FilteredElementCollector(doc)
        coll.OfClass(GetType(Family))
        Dim t_elements = coll.ToElements
        Dim f_elements = (From element In t_elements Where element.Name.Equals(name) Select element)
        If f_elements.Count = 0 Then
            Exit Sub
        End If
        ' Every family with that name is deleted, not just the first one.
        For Each item As Family In f_elements
            doc.Delete(item.Id)
        Next
    End Sub
    ''' <summary>
    ''' 载入族
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function RevitLoadFamily(commandData As ExternalCommandData) As Boolean
        Dim projectDoc = commandData.Application.ActiveUIDocument.Document
        ' PostCommand only queues the command, and Revit runs it after the external command
        ' returns. A True result therefore means the command was accepted for posting, not that it
        ' has run.
        Dim deleteAllWallInstanceId = RevitCommandId.LookupPostableCommandId(CType(32984, PostableCommand))

        ' When the command cannot be posted, a message is shown and False is returned without
        ' posting.
        If (commandData.Application.CanPostCommand(deleteAllWallInstanceId) = False) Then
            TaskDialog.Show("错误：", "无法进行这项操作！")
            Return False
        End If

        ' Any exception from PostCommand is swallowed, and the function still returns True.
        Try
            Try
                commandData.Application.PostCommand(deleteAllWallInstanceId)
            Catch ex As Exception

            End Try
        Finally
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 载入族
    ''' </summary>
    ''' <param name="familyDoc"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Shared Function LoadFamily(familyDoc As Document, name As String) As FamilyInstance
        Dim fmlInstance As FamilyInstance
        fmlInstance = Nothing
        Try
            If familyDoc Is Nothing Then
                Exit Try
            End If

            ' familyDoc is loaded into doc using ProjectFamLoadOption to answer overwrite
            ' questions. The returned Family is then renamed inside the transaction further down.
            Dim family As Family
            ' Call by family document.
            family = familyDoc.LoadFamily(doc, New ProjectFamLoadOption)
            Dim fmlSymbol As FamilySymbol
            ' Of the loaded family's types, the one whose ElementId has the smallest integer value
            ' is used. If the family has no types, Min throws, the empty Catch handles it, and
            ' Nothing is returned.
            fmlSymbol = TryCast(doc.GetElement(New ElementId((From x In family.GetFamilySymbolIds Select x.IntegerValue).Min)), FamilySymbol)
            Dim options = New SaveAsOptions()
            options.OverwriteExistingFile = True
            ' The family document is saved as name plus ".rfa", overwriting any existing file, and
            ' then closed. That file is deleted at the end, once the instance exists.
            Dim fmlPath As String = name & ".rfa"
            familyDoc.SaveAs(fmlPath, options)
            '删除开头为family的000.rfa文件
            familyDoc.Close()
            ' Cleanup scans the folder of the executing assembly and deletes every file whose name
            ' contains both name and "000". For name "三维线", a file "三维线.0001.rfa" would match.
            Dim dir As New DirectoryInfo(Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location))
            Dim fls As List(Of FileInfo) = dir.GetFiles().ToList()
            For Each fi In fls
                If fi.Name.Contains(name) AndAlso fi.Name.Contains("000") Then
                    fi.Delete()
                End If
            Next
            ' Without a type, the method returns before any transaction, so nothing is placed.
            If fmlSymbol Is Nothing Then
                Return fmlInstance
            End If
            ' The transaction renames the family and activates the type before placing it, because
            ' an inactive FamilySymbol cannot be used by NewFamilyInstance. The instance is placed
            ' at the origin as non-structural.
            Using trans As New Transaction(doc)
                trans.Start("创建实例")
                family.Name = name
                If Not fmlSymbol.IsActive Then
                    fmlSymbol.Activate()
                End If
                fmlInstance = doc.Create.NewFamilyInstance(XYZ.Zero, fmlSymbol, StructuralType.NonStructural)

                trans.Commit()
            End Using
            File.Delete(fmlPath)
        Catch ex As Exception

        Finally
            ' This closes the family document without saving whenever it is still valid, for
            ' example when an exception struck before the Close above. Any exception leaves
            ' fmlInstance as Nothing unless it came after NewFamilyInstance.
            If familyDoc IsNot Nothing AndAlso familyDoc.IsValidObject Then familyDoc.Close(False)
        End Try
        Return fmlInstance
    End Function
    ''' <summary>
    ''' 获取新建document的方法
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Shared Function GetFamilyDocument(name As String) As Document
        Dim familyDoc As Document
        familyDoc = Nothing
        ' The template path is built as <assembly folder>\RFT\<Revit VersionNumber>\<name>.rft, so
        ' each Revit version reads its own template subfolder.
        Dim str = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFT\" & doc.Application.VersionNumber & "\" & name & ".rft"
        familyDoc = doc.Application.NewFamilyDocument(str)
        Return familyDoc
    End Function

    ''' <summary>
    ''' 获取族Id，用族类型，查找
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="familyName"></param>
    ''' <returns></returns>
    Public Shared Function GetFamily(doc As Document, familyName As String) As List(Of Family)
        ' The category comes from a cast numeric BuiltInCategory. Each FamilySymbol in it adds its
        ' Family, so a family with three types appears three times in the result.
        Dim rtnFamilys = New List(Of Family)
        Dim fmlCollector As FilteredElementCollector
        fmlCollector = New FilteredElementCollector(doc)
        fmlCollector.OfCategory(CType(-2003000, BuiltInCategory))
        Dim allFmls = fmlCollector.ToElements.ToList

        If allFmls IsNot Nothing AndAlso allFmls.Count <> 0 Then
            For Each fml In allFmls
                If TypeOf fml Is FamilySymbol = False Then Continue For
                rtnFamilys.Add(CType(fml, FamilySymbol).Family)
            Next
        End If
        Return rtnFamilys
    End Function
    ''' <summary>
    ''' Collects like GetFamily but over curtain wall panels, again adding one Family entry per
    ''' FamilySymbol, duplicates included.
    ''' </summary>
    Public Shared Function GetAdaptiveFamily(doc As Document) As List(Of Family)
        Dim rtnFamilys As New List(Of Family)
        Dim colFamilies As FilteredElementCollector = New FilteredElementCollector(doc)
        colFamilies = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_CurtainWallPanels)
        Dim allFmls = colFamilies.ToElements.ToList
        If allFmls IsNot Nothing AndAlso allFmls.Count <> 0 Then
            For Each fml In allFmls
                If TypeOf fml Is FamilySymbol = False Then Continue For
                rtnFamilys.Add(CType(fml, FamilySymbol).Family)
            Next
        End If
        Return rtnFamilys
    End Function
    ''' <summary>
    ''' 由法向量和原点创建一个平面
    ''' </summary>
    ''' <param name="origin"></param>
    Public Shared Function CreatePlaneByOriginAndBasis(normal As XYZ, origin As XYZ) As Plane

        ' basisX is normal × Z and basisY is normal × basisX. For normal (1,0,0), X becomes
        ' (0,-1,0) and Y becomes (0,0,-1), and X × Y gives back (1,0,0). A normal parallel to Z
        ' gives a zero cross product, so no valid basis can be formed.
        Dim rotateBasis1 As XYZ = New XYZ(0, 0, 1)
        Dim basisX As XYZ = normal.CrossProduct(rotateBasis1).Normalize()
        Dim basisY As XYZ = normal.CrossProduct(basisX).Normalize()

        Dim plane_ As Plane = Plane.CreateByOriginAndBasis(origin, basisX, basisY)

        Return plane_
    End Function
    Public Shared Function CreatePlaneByOriginAndBasisZero(normal As XYZ, origin As XYZ) As Plane
        ' The normal is first flattened to the XY plane, so the resulting plane is always
        ' vertical. For example, (1,0,1) becomes (1,0,0) and yields the same basis as above. A
        ' purely vertical normal flattens to zero.
        normal = New XYZ(normal.X, normal.Y, 0)
        Dim rotateBasis1 As XYZ = New XYZ(0, 0, 1)
        Dim basisX As XYZ = normal.CrossProduct(rotateBasis1).Normalize()
        Dim basisY As XYZ = normal.CrossProduct(basisX).Normalize()

        Dim plane_ As Plane = Plane.CreateByOriginAndBasis(origin, basisX, basisY)

        Return plane_
    End Function
    ''' <summary>
    ''' 载入族,直接移动
    ''' </summary>
    ''' <param name="familyDoc"></param>
    ''' <param name="name"></param>
    Public Shared Function RevitDocLoadFamily(familyDoc As Document, name As String) As FamilyInstance
        ' Deletion runs and commits in its own transaction, with BrivaLinFailureHandler as
        ' preprocessor, before LoadFamily opens its transaction. This order means no older family
        ' with that name remains when the new one is loaded and renamed.
        Dim fam As FamilyInstance
        Using trans0 = New Transaction(doc)
            SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, trans0)
            trans0.Start("delete family")
            '先删除以前添加的三维线族
            ' Call by project doc, then reload to project.
            DeleteFamilyBySameName(name)
            trans0.Commit()
        End Using
        fam = LoadFamily(familyDoc, name)
        Return fam
    End Function
    Public Shared Function GetFamilySymbolCurves(familySymbol As FamilySymbol) As List(Of Curve)
        '获取族中的多断线曲线
        Dim opt = New Options
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Fine
        Dim ITEM = New CurveLoop
        Dim geo = familySymbol.Geometry(opt)
        Dim mycurves = GetSymbolLineFromGeometryElement(geo)
        Return mycurves
    End Function
    ''' <summary>
    ''' 获取族symbol中的线
    ''' </summary>
    ''' <param name="geoElem"></param>
    Public Shared Function GetSymbolLineFromGeometryElement(ByVal geoElem As GeometryElement) As List(Of Curve)
        ' Nothing returns an empty list. Only Line and Arc objects directly in geoElem are kept,
        ' so nested GeometryInstance content is not visited and solids are cast but not used.
        Dim outcurves = New List(Of Curve)
        If geoElem Is Nothing Then
            Return outcurves
        End If
        For Each geoObj As GeometryObject In geoElem
            '如果对象是线
            If TypeOf geoObj Is Line Then
                Dim geoLine As Line = CType(geoObj, Line)
                ' The line is rebuilt as a new bound line from its two end points, keeping its
                ' direction.
                Dim tmpline As Line = Line.CreateBound(geoLine.GetEndPoint(0), geoLine.GetEndPoint(1))
                ''CurveLoop中添加曲线只能是顺时针
                outcurves.Add(tmpline)
            ElseIf TypeOf geoObj Is Arc Then
                Dim rtnArc = CType(geoObj, Arc)
                ' The arc is rebuilt from its end points and the point at normalized parameter
                ' 0.5. The shape is kept, but the result no longer refers to the symbol's
                ' geometry.
                Dim tmpArc = Arc.Create(rtnArc.GetEndPoint(0), rtnArc.GetEndPoint(1), rtnArc.Evaluate(0.5, True))
                ''CurveLoop中添加曲线只能是顺时针
                outcurves.Add(tmpArc)
            ElseIf TypeOf geoObj Is Solid Then
                ''如果对象是实体
                Dim geoSolid As Solid
                geoSolid = CType(geoObj, Solid)
            End If
        Next
        Return outcurves
    End Function
    Public Shared Function GetCurveLoop() As CurveLoop
        'curveloop,定位
        Dim ColFromClass = New FilteredElementCollector(doc)
        ' Every generic-model FamilyInstance in doc contributes curves from its instance geometry,
        ' appended in collector order. CurveLoop.Append needs each curve to start where the
        ' previous one ended, so the instances' curves must already run head to tail.
        Dim oStrutFramings = ColFromClass.OfCategory(BuiltInCategory.OST_GenericModel).OfClass(GetType(FamilyInstance)).ToList

        Dim opt = New Options
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Fine
        opt.IncludeNonVisibleObjects = True
        Dim ITEM = New CurveLoop
        For Each elem In oStrutFramings
            Dim geo = elem.Geometry(opt)
            Dim mycurves = GetLineFromGeometryElement(geo)
            For Each mm In mycurves
                ITEM.Append(mm)
            Next
        Next
        Return ITEM
    End Function
    ''' <summary>
    ''' 获取主体的线
    ''' </summary>
    ''' <param name="geoElem"></param>
    Public Shared Function GetLineFromGeometryElement(ByVal geoElem As GeometryElement) As List(Of Curve)
        ' Only GeometryInstance objects are expanded, and only one level deep, so curves lying
        ' directly in geoElem are ignored. A Nothing geoElem throws in the For Each.
        Dim GeoCurveLoops = New List(Of Curve)

        For Each geoObj As GeometryObject In geoElem
            If TypeOf geoObj Is GeometryInstance Then
                Dim geoInstance As GeometryInstance = CType(geoObj, GeometryInstance)
                Dim tmpCurveLoops = GetLineFromInstanceGeometry(geoInstance.GetInstanceGeometry)
                GeoCurveLoops.AddRange(tmpCurveLoops)
            End If
        Next
        Return GeoCurveLoops
    End Function
    Public Shared Function GetLineFromInstanceGeometry(ByVal geoElem As GeometryElement) As List(Of Curve)
        Dim GeoCurves = New List(Of Curve)
        ' All three branches add the object unchanged, so every Curve subtype ends up in the list
        ' and any other geometry is skipped.
        For Each geoObj As GeometryObject In geoElem
            '如果对象是曲线
            If TypeOf geoObj Is HermiteSpline Then
                Dim geoCurve As HermiteSpline = CType(geoObj, HermiteSpline)
                GeoCurves.Add(geoCurve)
            ElseIf TypeOf geoObj Is Line Then
                Dim geoCurve As Line = CType(geoObj, Line)
                GeoCurves.Add(geoCurve)
            ElseIf TypeOf geoObj Is Curve Then
                Dim geoCurve As Curve = CType(geoObj, Curve)
                GeoCurves.Add(geoCurve)
            End If
        Next
        Return GeoCurves
    End Function

    Public Shared Function CreatehermiteSpline(curvePtList As List(Of List(Of XYZ)), familyDoc As Document) As List(Of CurveByPoints)
        Dim hermites = New List(Of CurveByPoints)
        ' One transaction on the family document covers all curves. Each inner list becomes
        ' reference points and one CurveByPoints through them, in list order. A list with fewer
        ' than two points makes NewCurveByPoints throw, and the Using disposes the transaction
        ' uncommitted, rolling back every curve.
        Using ts = New Transaction(familyDoc, " create curve")
            SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, ts)
            ts.Start()
            Dim m_count As Integer = 0
            For i As Integer = 0 To curvePtList.Count - 1
                Dim m_XyzList = curvePtList.Item(i)
                Dim refPointArray = New ReferencePointArray()
                For j As Integer = 0 To m_XyzList.Count - 1
                    Dim refPointA As ReferencePoint = familyDoc.FamilyCreate.NewReferencePoint(m_XyzList.Item(j))
                    refPointArray.Append(refPointA)
                    m_count = m_count + 1
                Next
                Dim refCurveByPoints As CurveByPoints = familyDoc.FamilyCreate.NewCurveByPoints(refPointArray)
                hermites.Add(refCurveByPoints)
            Next
            ts.Commit()
        End Using
        Return hermites
    End Function
    '获取曲线上的点
    Public Shared Function GetHermiteSpline(elem As Element) As Curve
        Dim opt = New Options
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Fine
        opt.IncludeNonVisibleObjects = True

        Dim all_curves = New List(Of Curve)
        Dim geo = elem.Geometry(opt)
        ' Curves come from the element's GeometryInstances only, as gathered by
        ' GetLineFromGeometryElement.
        Dim mycurves = GetLineFromGeometryElement(geo)
        For Each curveloop In mycurves
            all_curves.Add(curveloop)
        Next

        Dim m_XyzList = New List(Of XYZ)
        For i As Integer = 0 To all_curves.Count - 1
            Dim curve = all_curves.ElementAt(i)
            Dim curXyzList = curve.Tessellate()
            ' Each tessellated point is dropped if IsSameXYZ finds it among points already
            ' collected from earlier curves. Points of the same curve are not compared with each
            ' other, because the filter runs before AddRange. For lines (0,0,0)-(1,0,0) and
            ' (1,0,0)-(2,0,0), the shared (1,0,0) is dropped from the second line, leaving three
            ' points.
            m_XyzList.AddRange((From m_xyz In curXyzList Where Not m_XyzList.Exists(Function(x) IsSameXYZ(x, m_xyz))).ToList())
        Next
        Dim m_Hermite As Curve = Nothing
        If m_XyzList.Count > 0 Then
            ' A non-periodic spline is fitted through the points in the order collected. With no
            ' points, Nothing is returned.
            m_Hermite = HermiteSpline.Create(m_XyzList, False)
        End If
        Return m_Hermite
    End Function
    Public Shared Function GetHermiteSpline() As Curve
        Dim oCurveLoop = GetCurveLoop()
        Dim m_XyzList = New List(Of XYZ)
        For i As Integer = 0 To oCurveLoop.Count - 1
            Dim curve = oCurveLoop.ElementAt(i)
            Dim curXyzList = curve.Tessellate()
            ' This applies the same de-duplication as the Element overload, but over the curves of
            ' GetCurveLoop.
            m_XyzList.AddRange((From m_xyz In curXyzList Where Not m_XyzList.Exists(Function(x) IsSameXYZ(x, m_xyz))).ToList())
        Next
        Dim m_Hermite As Curve = Nothing
        ' There is no empty check here, so an empty loop reaches HermiteSpline.Create, which needs
        ' at least two points.
        m_Hermite = HermiteSpline.Create(m_XyzList, False)
        Return m_Hermite
    End Function
    ''' <summary>
    ''' 获取族文档中的几何参数
    ''' </summary>
    ''' <param name="projectDoc"></param>
    ''' <returns></returns>
    Public Shared Function FindProjectPara(projectDoc As Document, family As Family) As BridgeFamilyDataClass
        Dim bridgeFamilyDataClass = New BridgeFamilyDataClass
        Dim familyDoc As Document = Nothing
        Try
            ' EditFamily opens a separate family document. It is closed without saving in Finally,
            ' so nothing read here changes the project.
            familyDoc = projectDoc.EditFamily(family)
            If (familyDoc.IsFamilyDocument) Then
                bridgeFamilyDataClass.FamilyName = family.Name
                Dim familyManager = familyDoc.FamilyManager
                Dim oFamilyCategory = family.FamilyCategory.Name
                Dim oFamType = familyManager.CurrentType
                Dim paramSet = familyManager.Parameters

                Dim datalist = New List(Of ParameterizationDataClass)
                For Each param As FamilyParameter In paramSet
                    If param.Definition.ParameterGroup = BuiltInParameterGroup.PG_GEOMETRY Then
                        Dim mydata = New ParameterizationDataClass
                        mydata.ParameterName = param.Definition.Name
                        ' IsInstance False gives "类型参数", and True gives "实例参数".
                        mydata.ParameterType = If(param.IsInstance = 0, "类型参数", "实例参数")
                        Dim value = oFamType.AsDouble(param)
                        If Not value.HasValue Then
                            mydata.ParameterValue = ""
                        Else
                            ' The condition reduces to: the name contains "坡", "梁肋中心线" or "角".
                            ' Such values are treated as radians and converted to degrees, so 0.1
                            ' becomes 5.72958. All other values are treated as feet and converted
                            ' to millimetres, so 0.5 becomes 152.4. Both are rounded to five
                            ' decimals.
                            If Not (Not param.Definition.Name.Contains("坡") AndAlso Not param.Definition.Name.Contains("梁肋中心线")) OrElse param.Definition.Name.Contains("角") Then
                                mydata.ParameterValue = Math.Round(((oFamType.AsDouble(param) * 180) / Math.PI).Value, 5)
                            Else
                                mydata.ParameterValue = Math.Round((oFamType.AsDouble(param) * 304.8).Value, 5).ToString()
                            End If
                        End If
                        datalist.Add(mydata)
                    End If
                Next
                ' Parameters are ordered by DataClassComparer before being stored. Any exception
                ' is shown in a TaskDialog, and the object is returned with whatever was filled in
                ' so far.
                datalist.Sort(New DataClassComparer)
                bridgeFamilyDataClass.ParameterizationDatas = datalist
            End If
        Catch ex As Exception
            TaskDialog.Show("错误：", ex.Message)
        Finally
            If familyDoc IsNot Nothing AndAlso familyDoc.IsValidObject Then familyDoc.Close(False)
        End Try
        Return bridgeFamilyDataClass
    End Function
    ''' <summary>
    ''' 获取项目中族类型的参数数据
    ''' </summary>
    ''' <param name="familySymbol"></param>
    ''' <returns></returns>
    Public Shared Function GetFamilySymbolParameterData(doc As Document, familySymbol As Element) As BridgeFamilyDataClass
        Using ts = New Transaction(doc)
            SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, ts)
            ts.Start("everything")
            ' The symbol must be activated in a committed transaction before its parameters are
            ' read. familySymbol must actually be a FamilySymbol, or the CType throws.
            If Not CType(familySymbol, FamilySymbol).IsActive Then
                CType(familySymbol, FamilySymbol).Activate()
            End If
            ts.Commit()
        End Using
        Dim bridgeFamilyDataClass = New BridgeFamilyDataClass
        bridgeFamilyDataClass.FamilyName = familySymbol.Name
        Dim datalist = New List(Of ParameterizationDataClass)
        Dim paramSet = familySymbol.Parameters
        For Each param As Parameter In paramSet
            If param.Definition.ParameterGroup = BuiltInParameterGroup.PG_GEOMETRY Then
                Dim mydata = New ParameterizationDataClass
                mydata.ParameterName = param.Definition.Name
                ' Each geometry-group value is converted from feet to millimetres by CInt, which
                ' rounds to the nearest integer with halves going to the even side. For example,
                ' 0.5 ft becomes 152.4 and is stored as "152". Every entry is labelled "类型参数",
                ' whatever its binding.
                mydata.ParameterValue = CInt(param.AsDouble * 304.8).ToString()
                mydata.ParameterType = "类型参数"
                datalist.Add(mydata)
            End If
        Next
        bridgeFamilyDataClass.ParameterizationDatas = datalist
        Return bridgeFamilyDataClass
    End Function
    ''' <summary>
    ''' 找出参数的GUID
    ''' </summary>
    ''' <param name="Elem"></param>
    ''' <param name="doc"></param>
    Public Shared Sub FindProjectPara(Elem As Element, doc As Document)
        Dim lstDefinition = New List(Of Definition)()
        ''获取实例参数
        Dim parameterBindings As BindingMap = doc.ParameterBindings
        Dim iterator As DefinitionBindingMapIterator = parameterBindings.ForwardIterator()
        While (iterator.MoveNext())
            Dim definition As Definition = iterator.Key
            Dim name As String = definition.Name
            Dim Type As ParameterType = definition.ParameterType
            ''是否属于实例参数
            Dim binding As TypeBinding = TryCast(iterator.Current, TypeBinding)
            '' 依次检查每个category
            If binding IsNot Nothing Then
                Dim cates As CategorySet = binding.Categories
                ' A definition is kept when its bound category set contains the category of Elem.
                If (cates.Contains(Elem.Category)) Then
                    lstDefinition.Add(definition)
                End If
            End If
        End While
    End Sub


    ''' <summary>
    ''' This is an instance method. profileLines is emptied, because SortCurves removes curves from
    ''' the list it is given.
    ''' </summary>
    Public Function GetProfileSweepLines(profileLines As List(Of Curve), curve As Curve) As List(Of CurveLoop)
        '创建轮廓的工作平面
        Dim profilePlane = GetProfilePlane(curve)
        '分类曲线，顺序连接放到一组中
        Dim sortCurvesList = SortCurves(profileLines)
        '创建轮廓闭合线循环
        Dim profileLoops = CreateProfileLoop(profilePlane, sortCurvesList)
        Return profileLoops
    End Function

    ''' <summary>
    ''' 创建轮廓工作平面,这个平面理论与curve垂直,将这个平面，将轮廓投影到上面，然后进行拾取轮廓线，并闭合成轮廓线
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    Public Shared Function GetProfilePlane(curve As Curve) As Plane
        ' BasisX of the derivative transform at normalized parameter 0 is the first derivative,
        ' that is, the tangent direction at the start. It is passed to RevitVersionClass.NewPlane
        ' together with the start point.
        Dim vecX As XYZ = curve.ComputeDerivatives(0, True).BasisX
        Dim plane = RevitVersionClass.NewPlane(vecX, curve.GetEndPoint(0))
        Return plane
    End Function
    ''' <summary>
    ''' Builds groups of touching curves and consumes detaCurves. Each group starts from the first
    ''' remaining curve. Its members are then scanned in turn, and for each member at most one
    ''' remaining curve touching it is moved into the group. Curves are ordered but never reversed.
    ''' For A (0→1), C (5→6) and B (1→2), the groups are [A, B] and [C].
    ''' </summary>
    Public Shared Function SortCurves(detaCurves As List(Of Curve)) As List(Of List(Of Curve))
        Dim curvesList = New List(Of List(Of Curve))()

        While detaCurves.Count > 0
            Dim curve = detaCurves.Item(0)
            detaCurves.RemoveAt(0)
            Dim curvelist = New List(Of Curve)()
            curvelist.Add(curve)

            Dim i As Integer = 0
            Do Until i > curvelist.Count - 1
                Dim curItem = (curvelist.Item(i))
                Dim thisCurve As Curve = curItem
                ' A closed curve such as a full circle has no end points, so reaching one stops
                ' the group from growing.
                If Not thisCurve.IsBound Then Exit Do
                Dim startPt = thisCurve.GetEndPoint(0)
                Dim endPt = thisCurve.GetEndPoint(1)
                For j As Integer = 0 To detaCurves.Count - 1
                    Dim curCurve = detaCurves.Item(j)
                    Dim otherCurve As Curve = curCurve
                    If Not otherCurve.IsBound Then Continue For
                    Dim detaStart = otherCurve.GetEndPoint(0)
                    Dim detaEnd = otherCurve.GetEndPoint(1)

                    ' While the group holds only its seed, only the seed's end point may link.
                    ' Once two or more curves are present, either end of the current member may
                    ' link, so the chain can also grow from its start.
                    If curvelist.Count = 1 Then
                        If Not RevitClass.IsSameXYZ(endPt, detaStart) AndAlso Not RevitClass.IsSameXYZ(endPt, detaEnd) Then
                            Continue For
                        End If
                    ElseIf curvelist.Count >= 2 Then
                        If Not RevitClass.IsSameXYZ(endPt, detaStart) AndAlso Not RevitClass.IsSameXYZ(endPt, detaEnd) AndAlso Not RevitClass.IsSameXYZ(startPt, detaStart) AndAlso Not RevitClass.IsSameXYZ(startPt, detaEnd) Then
                            Continue For
                        End If
                    End If
                    curvelist.Add(curCurve)
                    ' The loop bound was fixed when the loop began, but it exits right after
                    ' RemoveAt, so the shrunken list is never indexed past its end.
                    detaCurves.RemoveAt(j)
                    Exit For
                Next
                i += 1
            Loop

            curvesList.Add(curvelist)
        End While

        Return curvesList
    End Function
    ''' <summary>
    ''' Builds one chain the same way as SortCurves and then stops. Curves that never touch the
    ''' chain stay in detaCurves for the caller.
    ''' </summary>
    Public Shared Function SortCurvesToOne(detaCurves As List(Of Curve)) As List(Of Curve)
        Dim curvesList = New List(Of Curve)
        While detaCurves.Count > 0
            Dim curve = detaCurves.Item(0)
            detaCurves.RemoveAt(0)
            curvesList.Add(curve)

            Dim i As Integer = 0
            Do Until i > curvesList.Count - 1
                Dim curItem = (curvesList.Item(i))
                Dim thisCurve As Curve = curItem
                If Not thisCurve.IsBound Then Exit Do
                Dim startPt = thisCurve.GetEndPoint(0)
                Dim endPt = thisCurve.GetEndPoint(1)
                For j As Integer = 0 To detaCurves.Count - 1
                    Dim curCurve = detaCurves.Item(j)
                    Dim otherCurve As Curve = curCurve
                    If Not otherCurve.IsBound Then Continue For
                    Dim detaStart = otherCurve.GetEndPoint(0)
                    Dim detaEnd = otherCurve.GetEndPoint(1)

                    If curvesList.Count = 1 Then
                        If Not RevitClass.IsSameXYZ(endPt, detaStart) AndAlso Not RevitClass.IsSameXYZ(endPt, detaEnd) Then
                            Continue For
                        End If
                    ElseIf curvesList.Count >= 2 Then
                        If Not RevitClass.IsSameXYZ(endPt, detaStart) AndAlso Not RevitClass.IsSameXYZ(endPt, detaEnd) AndAlso Not RevitClass.IsSameXYZ(startPt, detaStart) AndAlso Not RevitClass.IsSameXYZ(startPt, detaEnd) Then
                            Continue For
                        End If
                    End If
                    curvesList.Add(curCurve)
                    detaCurves.RemoveAt(j)
                    Exit For
                Next
                i += 1
            Loop
            '只需要一个
            Exit While
        End While
        Return curvesList
    End Function
    '' <summary>
    '' 将拾取的轮廓线闭合
    '' </summary>
    Public Shared Function CreateProfileLoop(profilePlane As Plane, detaCurvesList As List(Of List(Of Curve))) As List(Of CurveLoop)
        Dim profileLoopList = New List(Of CurveLoop)
        For Each detaCurves As List(Of Curve) In detaCurvesList
            Dim profileLoop = GetRotationCurveLoop(profilePlane, detaCurves)
            If profileLoop.IsOpen = False Then profileLoopList.Add(profileLoop)
        Next
        Return profileLoopList
    End Function
    Public Shared Function CreateProfileLoop(profilePlane As Plane, detaCurves As List(Of Curve)) As List(Of CurveLoop)
        Dim profileLoopList = New List(Of CurveLoop)
        Dim profileLoop = GetRotationCurveLoop(profilePlane, detaCurves)
        If profileLoop.IsOpen = False Then profileLoopList.Add(profileLoop)

        Return profileLoopList
    End Function

    ''' <summary>
    ''' Each bound curve is mapped onto the plane and joined to the end of the previous result. The
    ''' last curve is flagged to close onto the first curve's start. Mapped curves that come back
    ''' Nothing are skipped.
    ''' </summary>
    Public Shared Function GetRotationCurveLoop(profilePlane As Plane, detaCurves As List(Of Curve)) As CurveLoop
        Dim loops = New List(Of Curve)
        For i = 0 To detaCurves.Count - 1
            Dim curCurve = detaCurves.Item(i)
            Dim m_curve As Curve = curCurve
            If m_curve.IsBound Then
                Dim end_To_end = False
                If i = detaCurves.Count - 1 Then end_To_end = True
                Dim curveOnPlane = GetCurveOnPlane(profilePlane, loops, m_curve, end_To_end)
                If curveOnPlane Is Nothing Then Continue For
                loops.Add(curveOnPlane)
            Else
                ' An unbound curve is taken to be a full circle, and the cast throws for anything
                ' else. It is split into halves from 0 to π and from π to 2π, because a closed
                ' curve cannot be joined end to end. The second half closes the loop.
                Dim cirle = CType(m_curve, Arc)
                Dim firstArc As Arc = Arc.Create(cirle.Center, cirle.Radius, 0, Math.PI, cirle.XDirection, cirle.YDirection)
                Dim secondArc As Arc = Arc.Create(cirle.Center, cirle.Radius, Math.PI, Math.PI * 2, cirle.XDirection, cirle.YDirection)

                Dim curveFirst = GetCurveOnPlane(profilePlane, loops, firstArc, False)
                Dim curveSecond = GetCurveOnPlane(profilePlane, loops, secondArc, True)

                loops.Add(curveFirst)
                loops.Add(curveSecond)
            End If
        Next
        Dim curveLoop = Autodesk.Revit.DB.CurveLoop.Create(loops)

        If Not curveLoop Is Nothing Then
            ' The finished loop is rotated 180° about the plane normal through its origin. A point
            ' at origin + 2·XVec + 1·YVec ends up at origin − 2·XVec − 1·YVec.
            curveLoop = CurveLoop.CreateViaTransform(curveLoop, Transform.CreateRotationAtPoint(profilePlane.Normal, Math.PI, profilePlane.Origin))
        End If
        Return curveLoop
    End Function

    Public Shared Function GetCurveOnPlane(ByVal profilePlane As Plane, ByVal loops As List(Of Curve), ByVal Curve_1 As Curve, ByVal endToEnd As Boolean) As Curve
        Dim start_UV = Curve_1.GetEndPoint(0)
        Dim end_UV = Curve_1.GetEndPoint(1)
        Dim middle_UV = Curve_1.Evaluate(0.5, True)

        Dim start_xyz As XYZ
        Dim end_xyz As XYZ
        Dim middle_xyz As XYZ

        ' A curve is treated as drawn in X-Y when both end Z values lie within 0.01 of zero, and
        ' otherwise as drawn in X-Z. The chosen pair becomes U and V on the plane. For example,
        ' (0,0,0)-(0,0,2) uses (0,0) and (0,2), giving origin and origin + 2·YVec.
        If IsSameValue(start_UV.Z, 0, 0.01) AndAlso IsSameValue(end_UV.Z, 0, 0.01) Then
            start_xyz = MmToFootPlanePoint(profilePlane, New UV(start_UV.X, start_UV.Y))
            end_xyz = MmToFootPlanePoint(profilePlane, New UV(end_UV.X, end_UV.Y))
            middle_xyz = MmToFootPlanePoint(profilePlane, New UV(middle_UV.X, middle_UV.Y))
        Else
            start_xyz = MmToFootPlanePoint(profilePlane, New UV(start_UV.X, start_UV.Z))
            end_xyz = MmToFootPlanePoint(profilePlane, New UV(end_UV.X, end_UV.Z))
            middle_xyz = MmToFootPlanePoint(profilePlane, New UV(middle_UV.X, middle_UV.Z))
        End If

        Dim curve As Curve = Nothing
        ' The first curve is mapped as it is. Later curves must touch the previous end: if they
        ' touch by their start they run forward, and if by their end they are reversed, so the
        ' loop always runs head to tail. Otherwise Nothing is returned, and only Arc or Line
        ' inputs produce a result.
        If loops.Count > 0 Then

            Dim lastCurve As Curve = loops.Last
            Dim lastStart = lastCurve.GetEndPoint(0)
            Dim lastEnd = lastCurve.GetEndPoint(1)


            If endToEnd Then
                Dim firstCurve As Curve = loops.First
                Dim firstStart = firstCurve.GetEndPoint(0)
                Dim firstEnd = firstCurve.GetEndPoint(1)

                ' Closing needs one end of the curve at the last end and the other at the first
                ' start. The result always runs from the last end to the first start. A non-arc
                ' becomes a line here, whatever its type.
                If (RevitClass.IsSameXYZ(lastEnd, start_xyz) AndAlso RevitClass.IsSameXYZ(firstStart, end_xyz)) OrElse (RevitClass.IsSameXYZ(lastEnd, end_xyz) AndAlso RevitClass.IsSameXYZ(firstStart, start_xyz)) Then

                    If TypeOf Curve_1 Is Arc Then
                        curve = Arc.Create(lastEnd, firstStart, middle_xyz)
                    Else
                        curve = Line.CreateBound(lastEnd, firstStart)
                    End If
                End If
            Else
                If RevitClass.IsSameXYZ(lastEnd, start_xyz) Then
                    If TypeOf Curve_1 Is Arc Then
                        curve = Arc.Create(lastEnd, end_xyz, middle_xyz)
                    ElseIf TypeOf Curve_1 Is Line Then
                        curve = Line.CreateBound(lastEnd, end_xyz)
                    End If
                ElseIf RevitClass.IsSameXYZ(lastEnd, end_xyz) Then
                    If TypeOf Curve_1 Is Arc Then
                        curve = Arc.Create(lastEnd, start_xyz, middle_xyz)
                    ElseIf TypeOf Curve_1 Is Line Then
                        curve = Line.CreateBound(lastEnd, start_xyz)
                    End If
                End If
            End If
        Else
            If TypeOf Curve_1 Is Arc Then
                curve = Arc.Create(start_xyz, end_xyz, middle_xyz)
            Else
                curve = Line.CreateBound(start_xyz, end_xyz)
            End If
        End If
        Return curve
    End Function

    Public Shared Function MmToFootPlanePoint(plane As Plane, pt As UV) As XYZ
        ' U and V are applied unscaled along XVec and YVec, so the result carries whatever unit
        ' the inputs had.
        Return plane.Origin + plane.XVec.Multiply(pt.U) + plane.YVec.Multiply(pt.V)
    End Function


    Public Shared Function IsSameXYZ(ByVal pt1 As XYZ, ByVal pt2 As XYZ) As Boolean
        Dim tmpDistance As Double = pt1.DistanceTo(pt2)
        ' Points count as equal when their distance is strictly below Precision.
        If tmpDistance < Precision Then Return True
        Return False
    End Function

    '将曲线移动到参照平面的高度
    Public Function MoveLineToReferencePlane(curve As Curve, refPlane As Plane) As Curve
        ' The whole curve is shifted so that its start point reaches the plane origin's Z. A start
        ' at Z 3 with the origin at Z 10 moves by +7. A sloped curve's end point keeps its offset
        ' from the plane.
        curve = curve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, refPlane.Origin.Z - curve.GetEndPoint(0).Z)))
        Return curve
    End Function
    '用以判断Double类型的值是否相等
    Public Shared Function IsSameValue(value1 As Double, value2 As Double, Optional wc As Double = 1) As Boolean
        ' The tolerance is inclusive and defaults to 1, so 2.0 and 2.9 count as equal, and 2.0 and
        ' 3.0 do too.
        If Math.Abs(value1 - value2) <= wc Then Return True
        Return False
    End Function
    Public Shared Function MatchStation(value As String) As Boolean
        Return Regex.IsMatch(value, pattern)
    End Function
    '将桩号转换成数字
    Public Shared Function ConvertPileMarkerToMeters(pileMarker As String) As Double
        ' Empty or Nothing gives 0. Otherwise the first character is dropped, the rest is split at
        ' "+", and each part goes to Double.Parse, which depends on the current culture. Text
        ' without "+" throws an index error, and non-numeric parts throw FormatException.
        If String.IsNullOrEmpty(pileMarker) Then Return 0

        Dim marker = pileMarker.Remove(0, 1)
        Dim strArray As String() = marker.Split("+"c)

        Dim kl As Double = Double.Parse(strArray(0))
        Dim dml As Double = Double.Parse(strArray(1))
        ' 将pile marker分为千米和米两部分
        Dim distance1 As Double = kl * 1000 * 1000
        Dim distance2 As Double = dml * 1000

        ' For "K12+345.6" with StartStation 0, the result is 12×1,000,000 + 345.6×1000 =
        ' 12,345,600. With StartStation 12000, it is 345,600.
        Return distance1 + distance2 - StartStation * 1000
    End Function
    ''' <summary>
    ''' 将里程数转换为桩号
    ''' </summary>
    ''' <param name="LC"></param>
    ''' <returns></returns>
    Public Shared Function LC2String(LC As Double) As String
        ' For 12,345,600: kl = trunc(12.3456) = 12, and dml = 12,345.6 − 12,000 = 345.6, giving
        ' "K12+345.600". For 5,200, the result is "K0+005.200", because the metre part is padded
        ' to seven characters.
        Dim kl As Integer = CInt(Math.Truncate(LC / 1000000))
        Dim dml As Double = LC / 1000 - kl * 1000.0
        Dim rtn As String = "K" & kl.ToString() & "+" & dml.ToString("F3").PadLeft(7, "0"c)
        Return rtn
    End Function
    ''' <summary>
    ''' 判断输入的数据是否是数值
    ''' </summary>
    ''' <param name="text">输入值</param>
    ''' <param name="MaxLen">最大位数</param>
    ''' <param name="minus">值的正负性,true,包含负数,false,只有零或正数</param>
    ''' <returns>返回true,为数值,返回false,非数值</returns>
    Public Shared Function FloatNumberMatch(text As String, Optional MaxLen As Integer = 999, Optional minus As Boolean = True, Optional zero As Boolean = False) As Boolean
        ' Text must be non-empty, pass IsNumeric and contain no "+". Each failing check shows its
        ' own MsgBox before returning False.
        If Not (Not String.IsNullOrEmpty(text) AndAlso IsNumeric(text)) OrElse text.Contains("+") Then
            MsgBox("输入的数据不是数值，设置为默认值", MsgBoxStyle.Information, "错误信息")
            Return False
        End If
        ' AndAlso binds tighter than OrElse. "0" is rejected only when zero is False, but a
        ' leading zero without a dot, such as "007", is rejected even when zero is True. "0.5"
        ' passes.
        If zero = False AndAlso text = "0" OrElse (text.Length > 1 AndAlso CStr(text.First) = "0" AndAlso Not text.Contains(".")) Then
            MsgBox("请输入大于0的数值，设置为默认值", MsgBoxStyle.Information, "错误信息")
            Return False
        End If

        If minus = False AndAlso text.Contains("-") Then
            MsgBox("输入的数据不是数值，设置为默认值", MsgBoxStyle.Information, "错误信息")
            Return False
        End If
        If text.Contains(".") Then
            '如果小数点是开头或者是结尾
            If CStr(text.First()) = "." OrElse CStr(text.Last()) = "." Then
                MsgBox("输入的数据不是数值，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Return False
            End If
        End If

        If Not MaxLen = 999 Then
            '如果值为999，即无限制，不执行以下代码
            text = Regex.Replace(text, "[^0-9]+", "")
            If text.Length > MaxLen Then
                Dim MinValue = 9
                Dim m_value = 0
                For m_value = 1 To MaxLen - 1
                    MinValue = MinValue * 10 + 9
                Next
                If Not minus Then
                    MsgBox("请输入1～" & MinValue & "范围的数值，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Else
                    MsgBox("请输入-" & MinValue & "～" & MinValue & "范围的数值，设置为默认值", MsgBoxStyle.Information, "错误信息")
                End If

                Return False
            End If
        End If
        Return True
    End Function
    Public Shared Function IsFromOpen(ofrm As Form) As Boolean
        Dim rtnBoo As Boolean = False
        ' Forms are matched by Name, not by instance. The first open match is brought to the top
        ' and True is returned.
        For Each eForm As Form In Application.OpenForms
            If eForm.Name = ofrm.Name Then
                eForm.TopMost = True
                rtnBoo = True
                Exit For
            End If
        Next
        Return rtnBoo
    End Function
    ''' <summary>
    ''' 拾取CAD曲线
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function PickDwgCurve(Optional ByRef name As String = "") As Curve
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument           '获取应用程序界面文档
        Dim project_selection = uidoc.Selection   '获取UIDocument的Selection对象
        Dim project_reference As Reference = Nothing
        Try
            ' Only references accepted by ImportCadSelectFilter can be picked. Cancelling or any
            ' other exception leaves the reference as Nothing, and the method returns Nothing.
            project_reference = project_selection.PickObject(ObjectType.PointOnElement, New ImportCadSelectFilter, "拾取CAD")
        Catch ex As Exception

        End Try
        '选择要编辑的对象
        '拾取CAD文件中的线
        ''所选择的对象要是CAD文件中的线
        If project_reference Is Nothing Then Return Nothing
        Dim object_CAD As ImportInstance = TryCast(doc.GetElement(project_reference), ImportInstance)
        Dim geoObject = object_CAD.GetGeometryObjectFromReference(project_reference)
        Dim geometryLineStyle As GraphicsStyle = doc.GetElement(geoObject.GraphicsStyleId)
        ' The name parameter receives the category name of the picked object's graphics style,
        ' even when the method later returns Nothing because the object is neither a curve nor a
        ' polyline.
        name = geometryLineStyle.GraphicsStyleCategory.Name
        Dim tran As Transform = object_CAD.GetTransform
        If Not (TypeOf geoObject Is Curve OrElse TypeOf (TryCast(geoObject, PolyLine)) Is PolyLine) Then Return Nothing
        If TypeOf geoObject Is Curve Then
            Dim tmpCurve = CType(geoObject, Curve)
            ' Import geometry is in the instance's own coordinates, so it is moved into model
            ' space by the import instance's transform.
            Dim tmpNewCurve As Curve = tmpCurve.CreateTransformed(tran)
            Return tmpNewCurve
        ElseIf TypeOf geoObject Is PolyLine Then
            Dim pLine As PolyLine = TryCast(geoObject, PolyLine)
            pLine = pLine.GetTransformed(tran)
            ' A polyline becomes a non-periodic spline through its transformed vertices, in their
            ' stored order.
            Dim m_XyzList As List(Of XYZ) = CType(pLine.GetCoordinates(), List(Of XYZ))
            Dim m_Hermite As Curve = Nothing
            If m_XyzList.Count > 0 Then
                m_Hermite = HermiteSpline.Create(m_XyzList, False)
            End If
            Return m_Hermite
        End If
        Return Nothing
    End Function

    Public Shared Sub CreateThreeLine(curvePtList As List(Of List(Of XYZ)))
        ' An empty list returns before any template is opened. Each inner point list becomes one
        ' curve in the "自适应公制常规模型" template, which is then loaded into doc as the family "三维线",
        ' replacing families of that name.
        If curvePtList.Count = 0 Then Exit Sub
        Dim threeFamName = "自适应公制常规模型"
        Dim familyDoc As Document = GetFamilyDocument(threeFamName)
        Dim curveFamName = "三维线"
        CreatehermiteSpline(curvePtList, familyDoc)
        RevitDocLoadFamily(familyDoc, curveFamName)
    End Sub
End Class
