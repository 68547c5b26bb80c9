' Gathers the rebar-related element types of a Revit document into dictionaries keyed by text, and
' creates new bar and hook types on request. Create builds an instance through LoadRebarRelated.
' That method first loads the families named in LoadRebarShapeFamily inside a transaction when the
' shape set lacks them, then scans the document for bar types, shapes, hook types and cover types.
' Rebar materials are read on first use and cached in MaterialCol and MaterialDic.
' LoadNewRebarType and CreateNewRebarType pick their material from MaterialDic by grade. Lengths
' move between millimetres and Revit's internal feet by the factor 304.8.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports BaseControlLib
Imports BaseControlLib.Progress
Imports CxGeometryLib
Imports Func.PubModule
Imports RebarEngine
Imports RebarEngine.Data
Imports RevitLib
Imports System.Windows.Forms

''' <summary>
''' Holds one snapshot of the document's rebar types; the dictionaries are filled once by
''' LoadRebarRelated and are not refreshed when new types are created later.
''' </summary>
Public Class RvtRebarParam
    ''' <summary>
    ''' Keyed by "diameter grade multiplier modelDiameter" as built in LoadBarTypes; when two types
    ''' give the same key, the first one found is kept.
    ''' </summary>
    Public BarTypes As Dictionary(Of String, RebarBarType)
    ''' <summary>
    ''' Keyed by shape name; LoadRebarRelated reports failure when this ends up empty.
    ''' </summary>
    Public BarShapes As Dictionary(Of String, RebarShape)
    ''' <summary>
    ''' Keyed by "style-factor-angle", with the angle in whole degrees, as built in
    ''' LoadBarHookTypes.
    ''' </summary>
    Public BarHookTypes As Dictionary(Of String, RebarHookType)
    Public BarCoverTypes As Dictionary(Of String, RebarCoverType)
    ''' <summary>
    ''' Cache behind MaterialCol; Nothing means not yet loaded.
    ''' </summary>
    Private _MaterialCol As Collection = Nothing

    ''' <summary>
    ''' Cache behind MaterialDic; Nothing means not yet loaded.
    ''' </summary>
    Private _MaterialDic As Dictionary(Of String, Autodesk.Revit.DB.Material) = Nothing

    ''' <summary>
    ''' Returns Nothing when the document has no rebar shapes, after LoadRebarRelated has already
    ''' shown its message, so callers must check the result.
    ''' </summary>
    Public Shared Function Create(ByVal doc As Document) As RvtRebarParam
        Dim aResult As New RvtRebarParam()
        If Not aResult.LoadRebarRelated(doc) Then
            Return Nothing
        Else
            Return aResult
        End If
    End Function
    ''' <summary>
    ''' The families are loaded before the type dictionaries are filled, so the later scans see
    ''' whatever the transaction added.
    ''' </summary>
    Private Function LoadRebarRelated(ByVal doc As Document) As Boolean
        Dim aTran As Transaction = Nothing
        Dim aIsFirstLoading As Boolean = False
        BarShapes = LoadBarShapes(doc)
        Try

            ' LoadRebarShapeFamily sets this flag to True by reference when it had to load
            ' families; the Finally block reads it to decide whether to save.
            aIsFirstLoading = False
            aTran = New Transaction(doc, "载入钢筋族")
            aTran.Start()
            LoadRebarShapeFamily(doc, aIsFirstLoading, BarShapes)
        Finally
            ' This runs in Finally, so whatever was loaded is committed even when loading threw;
            ' the exception then still propagates out of Create.
            If aTran IsNot Nothing AndAlso aTran.GetStatus() = TransactionStatus.Started Then
                aTran.Commit()
            End If
            ' The document is saved only after the commit, and only when families were actually
            ' loaded.
            If aIsFirstLoading Then
                doc.Save()
            End If
        End Try

        BarTypes = LoadBarTypes(doc)
        '重新调取一次族的信息
        BarShapes = LoadBarShapes(doc)
        BarHookTypes = LoadBarHookTypes(doc)
        BarCoverTypes = LoadBarCoverTypes(doc)
        ' A shapes count of zero is the single failure case; missing bar, hook or cover types do
        ' not fail the load.
        If BarShapes.Count > 0 Then
            Return True
        End If
        MessageHelper.MessageBoxTool.ShowMessageBox("请将钢筋族文件复制到软件路径下再使用！", "提示")
        Return False

    End Function

    Public ReadOnly Property MaterialCol As Collection
        Get
            ' Built on first access and then reused, so materials added to the document afterwards
            ' do not appear here.
            If _MaterialCol Is Nothing Then
                _MaterialCol = LoadMaterial(m_doc)
            End If
            Return _MaterialCol
        End Get

    End Property
    Private Function LoadMaterial(ByVal doc As Document) As Collection
        Dim aFilteredElementCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim eleList As List(Of Element) = aFilteredElementCollector.OfClass(GetType(Autodesk.Revit.DB.Material)).ToElements()
        Dim Coll As New Collection
        For Each aMaterial As Autodesk.Revit.DB.Material In eleList
            ' The MaterialClass match is exact and case-sensitive, so only materials whose class
            ' is exactly "Rebar" are kept.
            If (aMaterial.MaterialClass.Equals("Rebar")) Then
                Coll.Add(aMaterial)
            End If
        Next
        Return Coll
    End Function

    Public ReadOnly Property MaterialDic As Dictionary(Of String, Autodesk.Revit.DB.Material)
        Get
            ' Built on first access like MaterialCol. LoadNewRebarType and CreateNewRebarType read
            ' it to find the material for a grade.
            If _MaterialDic Is Nothing Then
                _MaterialDic = LoadMaterialDic(m_doc)
            End If
            Return _MaterialDic
        End Get
    End Property
    Private Function LoadMaterialDic(ByVal doc As Document) As Dictionary(Of String, Autodesk.Revit.DB.Material)
        Dim aFilteredElementCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim eleList As List(Of Element) = aFilteredElementCollector.OfClass(GetType(Autodesk.Revit.DB.Material)).ToElements()
        Dim Dic As New Dictionary(Of String, Autodesk.Revit.DB.Material)
        For Each aMaterial As Autodesk.Revit.DB.Material In eleList
            If (aMaterial.MaterialClass.Equals("Rebar")) Then
                ' When several rebar materials share a name, the first one enumerated wins and
                ' later ones are skipped silently.
                If Not Dic.ContainsKey(aMaterial.Name) Then Dic.Add(aMaterial.Name, aMaterial)
            End If
        Next
        Return Dic
    End Function
    ''' <summary>
    ''' Builds a composite key for each bar type. For example, a diameter of 0.0656168 ft gives
    ''' 0.0656168 × 304.8 ≈ 20.0. With the material text "钢筋-HRB400", which splits to
    ''' ["钢筋","HRB400"], the key becomes "20 HRB400 &lt;multiplier&gt; 20".
    ''' </summary>
    Private Function LoadBarTypes(ByVal doc As Document) As Dictionary(Of String, RebarBarType)
        Dim aFilteredElementCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        aFilteredElementCollector.OfClass(GetType(RebarBarType))
        Dim aTypeList As List(Of RebarBarType) = aFilteredElementCollector.Cast(Of RebarBarType)().ToList()
        Dim ch() As Char = {" ", "-", "_"}
        Dim aResult As New Dictionary(Of String, RebarBarType)
        For Each aBarType As RebarBarType In aTypeList
            Dim barMultiplier_ As BarTypeMultiplier = RvtBarTypeMultiplier.Create(aBarType)
            Dim barDepth As Double = Math.Round(aBarType.get_Parameter(BuiltInParameter.REBAR_BAR_DIAMETER).AsDouble() * 304.8, 1)
            Dim marketName As String = aBarType.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM).AsValueString().Trim(" ")
            ' When the material text has no "-" or "_", the grade is taken from the type name
            ' split on spaces instead, so the second word is used.
            Dim nametypes() As String = marketName.Split("-"c, "_"c)
            If (nametypes.Length = 1) Then
                nametypes = aBarType.Name.Split(" ")
            End If
            ' This is the fallback grade, used when neither the material text nor the type name
            ' yields a second part.
            Dim GJType As String = "HPB300"
            If (nametypes.Length > 1) Then
                GJType = nametypes(1).Trim(" ")
            End If

            Dim barName_ = barDepth
            ' The model diameter parameter is read through RevitVersionClass; when it returns
            ' Nothing, the key repeats the nominal diameter.
            Dim aParameter_ As Parameter = RevitVersionClass.GetRebarModelDIAMETER(aBarType)
            If aParameter_ IsNot Nothing Then
                barName_ = Math.Round(aParameter_.AsDouble() * 304.8, 1)
            End If
            Dim key As String = CStr(barDepth) + " " + GJType + " " + barMultiplier_.ToString() + " " + CStr(barName_)

            If aResult.ContainsKey(key) Then Continue For
            aResult.Add(key, aBarType)

        Next
        Return aResult

    End Function

    '创建新的钢筋类型
    Private Sub LoadNewRebarBarType(ByVal doc As Document, ByRef IsFirstLoading As Boolean, ByVal BarTypes As Dictionary(Of String, RebarBarType))

        Dim aBarTypeNameArr() As String = GetLoadRebarBarTypeName(BarTypes)
        If aBarTypeNameArr Is Nothing OrElse aBarTypeNameArr.Count = 0 Then
            Return
        End If
        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在载入钢筋族……")
        Try
            Try
                ' The flag is raised before creation starts, so the caller sees True even when
                ' creation fails partway.
                IsFirstLoading = True
                LoadNewRebarBarTypes(doc, aBarTypeNameArr)


            Catch ex As Exception
                MessageHelper.MessageBoxTool.ShowMessageBox("创建新的钢筋类型发生异常，将使用默认类型进行绘制钢筋", "提示")
            End Try
        Finally
            MarqueeProgress.close()
        End Try

    End Sub

    ''' <summary>
    ''' Creation goes ahead only when the document holds at least one Rebar-class material. The
    ''' collection built here serves only as that check.
    ''' </summary>
    Private Sub LoadNewRebarBarTypes(ByVal doc As Document, ByVal barTypeNameArr() As String)
        If barTypeNameArr Is Nothing OrElse barTypeNameArr.Count = 0 Then
            Return
        End If
        Dim aMaterialColl As New Collection
        Dim aFilteredElementCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim collList As List(Of Element) = aFilteredElementCollector.OfClass(GetType(Autodesk.Revit.DB.Material)).ToElements()

        For Each aMaterial As Autodesk.Revit.DB.Material In collList
            If (aMaterial.MaterialClass.Equals("Rebar")) Then
                aMaterialColl.Add(aMaterial)
            End If
        Next
        If aMaterialColl.Count = 0 Then
            Return
        End If

        For Each barTypeName In barTypeNameArr
            LoadNewRebarType(doc, barTypeName)
        Next


    End Sub

    ''' <summary>
    ''' Expects barTypeName as "diameterMm grade", for example "25 HRB400". With that input, wjz is
    ''' 25, lx is "HRB400" and the diameter set is 25/304.8 ≈ 0.0820 ft. A name with no space makes
    ''' arr(1) throw. RebarBarType.Create changes the document, so a transaction must already be
    ''' open.
    ''' </summary>
    Public Function LoadNewRebarType(ByVal doc As Document, ByVal barTypeName As String) As RebarBarType
        If MaterialDic Is Nothing Then Return Nothing
        Dim arr() = barTypeName.Split(" ")
        Dim wjz = arr(0)
        Dim lx = arr(1)
        Dim aNewRebarBarType As RebarBarType = RebarBarType.Create(doc)
        aNewRebarBarType.Name = barTypeName
        Dim aParameter As Parameter = Nothing
        '是否光圆
        aParameter = aNewRebarBarType.get_Parameter(BuiltInParameter.REBAR_BAR_DEFORMATION_TYPE)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            ' The deformation type is set to 1 only for HPB300 and to 0 for every other grade.
            aParameter.Set(CInt(IIf(lx.Equals("HPB300"), 1, 0)))
        End If
        aParameter = aNewRebarBarType.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            Dim aMaterial As Autodesk.Revit.DB.Material = Nothing
            Dim aMaterialName As String = "钢筋-" + lx

            ' When no material named "钢筋-" plus the grade exists, the material parameter is left
            ' unchanged.
            If MaterialDic.ContainsKey(aMaterialName) Then
                aMaterial = MaterialDic(aMaterialName)
                aParameter.Set(aMaterial.Id)
            End If

        End If
        aParameter = aNewRebarBarType.get_Parameter(BuiltInParameter.REBAR_BAR_DIAMETER)
        Dim wjz1 = CDbl(wjz) / 304.8
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(wjz1)
        End If

        ' Grades not listed below keep the multiplier 4 for both hooks.
        Dim aStandardHookMultiplier = 4.0
        Dim aStripHookMultiplier = 4.0
        Select Case lx
            Case "HPB300"
                aStandardHookMultiplier = 2.5
                aStripHookMultiplier = 2.5
            Case "HRB335", "HRBF335"
                aStandardHookMultiplier = 4
                aStripHookMultiplier = 4
            Case "HRB400", "HRB400E", "HRBF400", "HRBF400E"
                aStandardHookMultiplier = 6
                ' For HRB400-family grades, diameters above 25 mm use 7 on the strip side. For
                ' example, 28 mm gives 28×7/304.8 ≈ 0.643 ft, while 25 mm stays at 6 and gives
                ' 25×6/304.8 ≈ 0.492 ft.
                If CDbl(wjz) > 25 Then
                    aStripHookMultiplier = 7
                Else
                    aStripHookMultiplier = 6
                End If
        End Select

        Dim aStandHookDepth As Double = CDbl(wjz) * aStandardHookMultiplier / 304.8
        Dim aStripHookDepth As Double = CDbl(wjz) * aStripHookMultiplier / 304.8

        ' The standard bend diameter takes the strip depth, while the stirrup bend diameter below
        ' takes the standard hook depth.
        aParameter = aNewRebarBarType.get_Parameter(BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(aStripHookDepth)
        End If
        aParameter = aNewRebarBarType.get_Parameter(BuiltInParameter.REBAR_STANDARD_HOOK_BEND_DIAMETER)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(aStandHookDepth)
        End If
        aParameter = aNewRebarBarType.get_Parameter(BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(aStandHookDepth)
        End If
        aParameter = aNewRebarBarType.get_Parameter(BuiltInParameter.REBAR_BAR_MAXIMUM_BEND_RADIUS)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(59.055118110236215)
        End If
        Return aNewRebarBarType

    End Function
    '创建新的杨筋类型
    Public Function CreateNewRebarType(ByVal doc As Document, ByVal gh As String, ByVal zj As Double, ByVal pMultilier As BarTypeMultiplier) As RebarBarType

        If MaterialDic Is Nothing Then Return Nothing

        Dim aRebarBarType As RebarBarType = RebarBarType.Create(doc)
        aRebarBarType.Name = CStr(zj) + " " + gh + " " + pMultilier.ToString()
        Dim aParameter As Parameter = Nothing
        '是否光圆
        aParameter = aRebarBarType.get_Parameter(BuiltInParameter.REBAR_BAR_DEFORMATION_TYPE)

        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(CInt(IIf(gh.Equals("HPB300"), 1, 0)))
        End If
        '钢筋材质
        aParameter = aRebarBarType.get_Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then

            Dim aMaterialName As String = "钢筋-" + gh
            Dim aMaterial As Autodesk.Revit.DB.Material = Nothing
            If MaterialDic.ContainsKey(aMaterialName) Then
                aMaterial = MaterialDic(aMaterialName)
                aParameter.Set(aMaterial.Id)
            End If

        End If
        aParameter = aRebarBarType.get_Parameter(BuiltInParameter.REBAR_BAR_DIAMETER)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(zj / 304.8)
        End If
        ' The model diameter gets the same value as the nominal diameter, so LoadBarTypes would
        ' rebuild the same number twice in its key.
        aParameter = RevitVersionClass.GetRebarModelDIAMETER(aRebarBarType)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(zj / 304.8)
        End If
        Dim aStandHookDepth As Double = zj * pMultilier.StandHookMultiplier / 304.8
        Dim aStripHookDepth As Double = zj * pMultilier.StripHookMultiplier / 304.8
        Dim aStandardBendDiameter As Double = zj * pMultilier.StandardBendMultiplier / 304.8

        aParameter = aRebarBarType.get_Parameter(BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(aStandardBendDiameter)
        End If
        aParameter = aRebarBarType.get_Parameter(BuiltInParameter.REBAR_STANDARD_HOOK_BEND_DIAMETER)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(aStandHookDepth)
        End If
        aParameter = aRebarBarType.get_Parameter(BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(aStripHookDepth)
        End If

        aParameter = aRebarBarType.get_Parameter(BuiltInParameter.REBAR_BAR_MAXIMUM_BEND_RADIUS)
        If aParameter IsNot Nothing AndAlso (Not aParameter.IsReadOnly) Then
            aParameter.Set(59.055118110236215)
        End If
        Return aRebarBarType
    End Function
    ''' <summary>
    ''' Marks the new material's class as "Rebar" so that the MaterialClass filters in this class
    ''' pick it up. A cache that is already built will not include it.
    ''' </summary>
    Private Function CreateMaterial(ByVal doc As Document, ByVal materialName As String) As Autodesk.Revit.DB.Material
        Dim id As Autodesk.Revit.DB.ElementId = Autodesk.Revit.DB.Material.Create(doc, materialName)
        Dim aMaterial As Autodesk.Revit.DB.Material = TryCast(doc.GetElement(id), Autodesk.Revit.DB.Material)
        aMaterial.MaterialClass = "Rebar"
        Return aMaterial
    End Function

    ''' <summary>
    ''' Replaces reCol by reference with the names of every GjbzData whose classification equals
    ''' ZJtype, in array order.
    ''' </summary>
    Private Sub loadStellProportionZJ(ByVal ZJtype As String, ByRef reCol As Collection)

        Dim aGjbzDataArray As GjbzDataArray = RebarDbUtility.GetGjbzDataArray()
        reCol = New Collection
        Dim count As Integer = aGjbzDataArray.Count - 1
        For index As Integer = 0 To count
            Dim aGjbzData As GjbzData = aGjbzDataArray.Item(index)
            If aGjbzData.GetClassiFyValue() = ZJtype Then
                reCol.Add(aGjbzData.Name)
            End If

        Next


    End Sub
    ''' <summary>
    ''' Returns one "diameter shortName" string for each diameter and grade pair that the project
    ''' collection maps and that BarTypes does not already hold. The outer loop runs over diameters.
    ''' It returns Nothing, not an empty array, when nothing is missing.
    ''' </summary>
    Private Function GetLoadRebarBarTypeName(ByVal BarTypes As Dictionary(Of String, RebarBarType)) As String()
        Dim aPrimeStellTypeCol As Collection = RebarDbUtility.LoadPrjGJTypeCol()
        Dim ZJTypeCol = New Collection
        loadStellProportionZJ("钢筋标准直径", ZJTypeCol)
        Dim gjTypes() As String = {"HRB335", "HPB300", "HRB400", "HRB400E", "HRBF400", "HRBF400E", "HRBF335", "HRBF335", "冷轧带肋HRB335", "冷轧带肋HRB400", "冷轧扭HRB335", "冷轧扭HRB400"}
        Dim barTypeNameArr() As String = Nothing
        For Each Zj In ZJTypeCol
            For Each GJTypeName In gjTypes
                ' Collection.Contains tests keys, so only grades registered as keys in the project
                ' collection are used. Each key's value is the short name put into the result.
                If Not aPrimeStellTypeCol.Contains(GJTypeName) Then
                    Continue For
                End If
                Dim gjShortName As String = CType(aPrimeStellTypeCol(GJTypeName), String)
                Dim barType As String = ZJ & " " & gjShortName
                If BarTypes.ContainsKey(barType) Then Continue For
                If barTypeNameArr Is Nothing Then
                    ReDim barTypeNameArr(0)
                Else
                    ' The array grows by one slot for each new name, and the last slot is then
                    ' filled.
                    ReDim Preserve barTypeNameArr(barTypeNameArr.Length)
                End If
                barTypeNameArr(barTypeNameArr.Length - 1) = barType

            Next
        Next
        Return barTypeNameArr
    End Function

    ''' <summary>
    ''' Keyed by shape name; a duplicate name keeps the first shape found.
    ''' </summary>
    Private Function LoadBarShapes(ByVal doc As Document) As Dictionary(Of String, RebarShape)
        Dim aFilteredElementCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        aFilteredElementCollector.OfClass(GetType(RebarShape))

        Dim aTypeList As List(Of RebarShape) = aFilteredElementCollector.Cast(Of RebarShape)().ToList()
        Dim aResult As New Dictionary(Of String, RebarShape)
        For Each aShape In aTypeList
            If aResult.ContainsKey(aShape.Name) Then Continue For
            aResult.Add(aShape.Name, aShape)
        Next
        Return aResult
    End Function



    ''' <summary>
    ''' Loads the four families only when either of the two required shape names is missing from
    ''' BarShapes. A Nothing BarShapes is first filled from the document.
    ''' </summary>
    Private Sub LoadRebarShapeFamily(ByVal doc As Document, ByRef IsFirstLoading As Boolean, ByRef BarShapes As Dictionary(Of String, RebarShape))
        If BarShapes Is Nothing Then BarShapes = LoadBarShapes(doc)

        If Not BarShapes.ContainsKey("直螺纹套筒-两端外露") OrElse Not BarShapes.ContainsKey("直螺纹套筒") Then
            IsFirstLoading = True
            MarqueeProgress.Start()
            Try
                MarqueeProgress.SetTipInfo("正在载入钢筋形状族……")
                CreateDetailElement.GetFamily(doc, "钢筋", "直螺纹套筒-两端外露")
                CreateDetailElement.GetFamily(doc, "钢筋", "组合螺栓头")
                CreateDetailElement.GetFamily(doc, "钢筋", "螺母")
                CreateDetailElement.GetFamily(doc, "钢筋", "直螺纹套筒")
            Catch ex As Exception
            Finally
                MarqueeProgress.close()
            End Try
        End If

    End Sub


    Private Function LoadBarHookTypes(ByVal doc As Document) As Dictionary(Of String, RebarHookType)


        Dim aFilteredElementCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        aFilteredElementCollector.OfClass(GetType(RebarHookType))

        Dim aTypeList As List(Of RebarHookType) = aFilteredElementCollector.Cast(Of RebarHookType)().ToList()
        Dim aResult As New Dictionary(Of String, RebarHookType)
        For Each aHookType In aTypeList
            Dim sType As String = aHookType.get_Parameter(BuiltInParameter.REBAR_HOOK_STYLE).AsValueString()
            Dim mutiplier As Double = Math.Round(aHookType.get_Parameter(BuiltInParameter.REBAR_HOOK_LINE_LEN_FACTOR).AsDouble(), 2)
            ' The angle is converted from radians to whole degrees. For example, 1.5708 rad gives
            ' 90, so a style text S with factor 12 yields the key "S-12-90".
            Dim angle As Double = Math.Round(aHookType.get_Parameter(BuiltInParameter.REBAR_HOOK_ANGLE).AsDouble() / Math.PI * 180)
            Dim barType As String = sType & "-" & mutiplier & "-" & angle
            If aResult.ContainsKey(barType) Then Continue For
            aResult.Add(barType, aHookType)
        Next
        Return aResult
    End Function

    ''' <summary>
    ''' The dictionary indexer throws KeyNotFoundException when the key is absent, so callers must
    ''' pass a key in the "style-factor-angle" form.
    ''' </summary>
    Public Function GetRebarHookType(ByVal hooktype As String) As RebarHookType
        Dim aHooktype As RebarHookType = BarHookTypes(hooktype)
        Return aHooktype
    End Function
    ''' <summary>
    ''' The angle arrives in degrees and is converted before RebarHookType.Create, which takes
    ''' radians. The style is Standard only for the exact string "抗滑桩钢筋"; every other stype gets
    ''' StirrupTie.
    ''' </summary>
    Public Function CreateRebarHookType(ByVal stype As String, ByVal angle As Double, ByVal multiplier As Double) As RebarHookType
        Dim ptAngle As Double = BaseCalculation.ConverAngleToRadian(angle)
        Dim aNewHook As RebarHookType = RebarHookType.Create(doc, ptAngle, multiplier)
        If stype = "抗滑桩钢筋" Then
            aNewHook.Style = RebarStyle.Standard
        Else
            aNewHook.Style = RebarStyle.StirrupTie
        End If
        Return aNewHook
    End Function
    ''' <summary>
    ''' Keyed by cover type name; a duplicate name keeps the first cover type found.
    ''' </summary>
    Private Function LoadBarCoverTypes(ByVal doc As Document) As Dictionary(Of String, RebarCoverType)
        Dim aFilteredElementCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        aFilteredElementCollector.OfClass(GetType(RebarCoverType))
        Dim aTypeList As List(Of RebarCoverType) = aFilteredElementCollector.Cast(Of RebarCoverType)().ToList()
        Dim aResult As New Dictionary(Of String, RebarCoverType)
        For Each aCoverType In aTypeList
            If aResult.ContainsKey(aCoverType.Name) Then Continue For
            aResult.Add(aCoverType.Name, aCoverType)
        Next
        Return aResult
    End Function


End Class
