' Creates Revit element types, placed elements, slab and raft rebar families and 3D views from
' drawing parameter objects, converting millimetre or metre inputs to Revit feet by dividing by
' 304.8. The New...Type functions get or build a FamilySymbol, FloorType or GridType through
' CreateDetailElement and write its size parameters. The Draw... functions place instances of
' those types, then tag both the type and the instance with a classification through
' SetCptTypeProperty, taken from the caller or from the keyword mapping cached in m_Mgr. The
' creating and drawing functions write to the document without opening a transaction, so the
' caller must hold one; Create3DView starts and commits its own.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports MxDrawXLib
Imports CxFmCommon
Imports RevitLibIxreVik
Imports RevitGeometryLib
Imports CxFmRevitBase.CustomRevitMethod

''' <summary>
''' All members are Shared, so the class keeps no per-instance state; its only field is the lazily
''' filled classification manager behind m_Mgr.
''' </summary>
Public Class ElementCreate

    ''' <summary>
    ''' Backing cache for m_Mgr; it stays Nothing until the first read of m_Mgr and is never reset,
    ''' so the XML configuration is read at most once while the assembly stays loaded.
    ''' </summary>
    Private Shared _m_Mgr As OutoClassifyManager
    ''' <summary>
    ''' Builds the keyword-to-classification mapping that DrawColumn, DrawBeam, DrawDoorWindowHole,
    ''' DrawBrickWall and DrawCoreWall consult when the caller gives no classify type. Each child of
    ''' /Config/Catagry supplies a Name attribute, and each of that child's own children supplies a
    ''' ClassifyName and a Keyword; the three values are passed together to Add. The first read
    ''' fills the cache and later reads return it unchanged; no lock guards the fill.
    ''' </summary>
    Public Shared ReadOnly Property m_Mgr() As OutoClassifyManager
        Get
            If _m_Mgr Is Nothing Then
                ' The configuration path is resolved next to the executing assembly, not the
                ' current directory; the trailing backslash lets the relative path below be
                ' appended directly.
                Dim path = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\"
                ' The manager is stored before the file is loaded, so if Load or the walk below
                ' throws, later reads return the partly filled manager instead of trying again.
                _m_Mgr = New OutoClassifyManager()
                Dim doc As New Xml.XmlDocument
                doc.Load(path + "Data\AiFmData\Config\AiFmAutoClassifyConfig.xml")
                Dim root = doc.SelectSingleNode("/Config/Catagry")
                ' Every direct child of the Catagry node is cast to XmlElement, and so is every
                ' child of each category in the inner loop, so both levels must contain only
                ' elements.
                For Each ele As Xml.XmlElement In root.ChildNodes
                    Dim typeName = ele.GetAttribute("Name")
                    For Each subEle As Xml.XmlElement In ele.ChildNodes
                        Dim classifyName = subEle.GetAttribute("ClassifyName")
                        Dim keyWord = subEle.GetAttribute("Keyword")
                        ' An attribute missing from the XML comes back from GetAttribute as an
                        ' empty string and is added as such.
                        _m_Mgr.Add(typeName, classifyName, keyWord)
                    Next
                Next
            End If
            Return _m_Mgr
        End Get
    End Property


    ''' <summary>
    ''' 获取网格类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDefualtGridTypeDic(ByVal doc As Autodesk.Revit.DB.Document) As Dictionary(Of String, GridType)
        ' Produces four grid types keyed None, TopNone, BottomNone and All, each with its two
        ' plan-view bubble end flags set from the arrays below; for example TopNone gets end 1 = 0
        ' and end 2 = 1, and All gets 1 and 1. Types are obtained through NewGirdType, so an
        ' existing type with the same name is reused and its flags overwritten rather than a
        ' second type being made. The dictionary keys equal the type names, letting callers pick a
        ' grid type by name.
        Dim DicNameArr As String() = New String() {"None", "TopNone", "BottomNone", "All"}
        ' DicNameArr, DicNumLeft and DicNumRight are parallel arrays read with the same index, so
        ' an entry added to one must be added to all three at the same position.
        Dim DicNumLeft As Integer() = New Integer() {0, 0, 1, 1}
        Dim DicNumRight As Integer() = New Integer() {0, 1, 0, 1}
        ' The two end parameters are found by these display names through GetElemParameter, so the
        ' names must match the parameters exactly as they appear on the grid type.
        Dim strLeft As String = "平面视图轴号端点 1 (默认)"
        Dim strRight As String = "平面视图轴号端点 2 (默认)"
        Dim t_Dic As New Dictionary(Of String, GridType)
        For i As Integer = 0 To DicNameArr.Length - 1
            ' NewGirdType returns Nothing when the document has no grid type to copy from, and the
            ' two parameter writes that follow depend on a type having been returned.
            Dim GridType As GridType = NewGirdType(doc, DicNameArr(i))
            RevitLibIxreVik.RevitVersionClass.GetElemParameter(GridType, strLeft).Set(DicNumLeft(i))
            RevitLibIxreVik.RevitVersionClass.GetElemParameter(GridType, strRight).Set(DicNumRight(i))
            t_Dic.Add(DicNameArr(i), GridType)
        Next
        Return t_Dic
    End Function


#Region "创建类型elementType"

    ''' <summary>
    ''' 创建新的矩形柱类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName">类型名称</param>
    ''' <param name="width">宽mm</param>
    ''' <param name="height">高mm</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewRectColumType(ByVal doc As Document, ByVal TypeName As String, ByVal width As Double, ByVal height As Double) As FamilySymbol
        ' Builds the type name with TextUtil.CreateMCDName from the name and both sizes, then asks
        ' CreateDetailElement.NewColumnType_JX for a type of the CX矩形柱 family with the sizes in
        ' feet; 400 by 600 mm becomes 1.3123 by 1.9685 ft. A Nothing from the helper is passed
        ' straight back.
        Dim typeN As String = TextUtil.CreateMCDName(TypeName, width, height)
        Dim newType As FamilySymbol = CreateDetailElement.NewColumnType_JX(doc, "CX矩形柱", typeN, width / 304.8, height / 304.8, False)
        If newType Is Nothing Then Return Nothing
        ' A FamilySymbol must be active before Revit can place instances of it, so the symbol is
        ' activated here rather than left to the caller.
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建新的圆形类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName">类型名称</param>
    ''' <param name="radius">半径mm</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewCircleColumType(ByVal doc As Document, ByVal TypeName As String, ByVal radius As Double) As FamilySymbol
        ' Same flow as NewRectColumType for the CX圆柱 family, with the name built by
        ' TextUtil.CreateCirlePoleName and only the radius converted to feet, so 500 mm gives
        ' 1.6404 ft.
        Dim typeN As String = TextUtil.CreateCirlePoleName(TypeName, radius)
        Dim newType As FamilySymbol = CreateDetailElement.NewColumnType_R(doc, "CX圆柱", typeN, radius / 304.8, False)
        If newType Is Nothing Then Return Nothing
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建新的异型柱类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewSpecialColumType(ByVal doc As Document, ByVal TypeName As String, ByVal curveArray As CurveArray) As FamilySymbol
        ' Builds a column type from a closed profile instead of sizes: the name comes from the
        ' type name alone via TextUtil.CreateSpecialPoleName, and the curve array, the document
        ' and its Application are handed to CreateDetailElement.NewColumnType_YX.
        Dim typeN As String = TextUtil.CreateSpecialPoleName(TypeName)
        Dim newType As FamilySymbol = CreateDetailElement.NewColumnType_YX(doc, doc.Application, curveArray, typeN, True)
        If newType Is Nothing Then Return Nothing
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建新的轴网对象类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewGirdType(ByVal doc As Document, ByVal typeName As String) As GridType
        ' Returns the grid type named typeName when one exists, otherwise duplicates the first
        ' grid type found under that name. The name test is an exact, case-sensitive string
        ' comparison. When the document holds no GridType in the OST_GridChains category the
        ' function returns Nothing, since there is nothing to duplicate.
        Dim gridTypes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(GridType)).OfCategory(BuiltInCategory.OST_GridChains).ToElements()
        If gridTypes.Count = 0 Then Return Nothing
        ' The first collected type serves only as the template for Duplicate; which type that is
        ' depends on collector order.
        Dim returnType As GridType = gridTypes(0)
        For Each gridtype As GridType In gridTypes
            If gridtype.Name = typeName Then Return gridtype
        Next
        ' Duplicate copies the template's parameter values, so the new type starts with the
        ' template's bubble settings until a caller such as GetDefualtGridTypeDic overwrites them.
        Return returnType.Duplicate(typeName)
    End Function

    ''' <summary>
    ''' 创建新的门类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName">类型名称</param>
    ''' <param name="width">宽mm</param>
    ''' <param name="height">高mm</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewDoorType(ByVal doc As Document, ByVal TypeName As String, ByVal width As Double, ByVal height As Double) As FamilySymbol
        ' Builds a type of the CX门 family named by TextUtil.CreateMCDName, writes 宽度 and 高度 in
        ' feet, and attaches the entity fetched for 门 so the type carries the door property set;
        ' NewWindowType and NewHoleType follow the same steps with their own family and entity
        ' names.
        Dim typeN As String = TextUtil.CreateMCDName(TypeName, width, height)
        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX门", typeN)
        If newType Is Nothing Then Return Nothing
        If Not newType.IsActive Then newType.Activate()

        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "宽度")
        ' Sizes arrive in millimetres while Revit stores lengths in feet: a 900 mm door width
        ' becomes 900 / 304.8 = 2.9528 ft, and a 2100 mm height 6.8898 ft.
        t_Parameter.Set(width / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "高度")
        t_Parameter.Set(height / 304.8)

        '添加属性
        RevitLibIxreVik.RevitDBOClass.AddProperty(newType, RevitLibIxreVik.RevitDBOClass.GetEntity("门", doc, Nothing, ""))

        Return newType
    End Function

    ''' <summary>
    ''' 创建新的窗类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName">类型名称</param>
    ''' <param name="width">宽mm</param>
    ''' <param name="height">高mm</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewWindowType(ByVal doc As Document, ByVal TypeName As String, ByVal width As Double, ByVal height As Double) As FamilySymbol
        ' Window counterpart of NewDoorType using the CX窗 family and the 窗 entity; here the width
        ' and height are written before the symbol is activated.
        Dim typeN As String = TextUtil.CreateMCDName(TypeName, width, height)
        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX窗", typeN)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "宽度")
        t_Parameter.Set(width / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "高度")
        t_Parameter.Set(height / 304.8)

        If Not newType.IsActive Then newType.Activate()

        '添加属性
        RevitLibIxreVik.RevitDBOClass.AddProperty(newType, RevitLibIxreVik.RevitDBOClass.GetEntity("窗", doc, Nothing, ""))
        Return newType
    End Function

    ''' <summary>
    ''' 创建洞类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName">类型名称</param>
    ''' <param name="width">宽mm</param>
    ''' <param name="height">高mm</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewHoleType(ByVal doc As Document, ByVal TypeName As String, ByVal width As Double, ByVal height As Double) As FamilySymbol
        ' Opening counterpart of NewDoorType using the CX洞 family, the same 宽度 and 高度 parameters
        ' and the 洞 entity.
        Dim typeN As String = TextUtil.CreateMCDName(TypeName, width, height)
        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX洞", typeN)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "宽度")
        t_Parameter.Set(width / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "高度")
        t_Parameter.Set(height / 304.8)
        If Not newType.IsActive Then newType.Activate()
        '添加属性
        RevitLibIxreVik.RevitDBOClass.AddProperty(newType, RevitLibIxreVik.RevitDBOClass.GetEntity("洞", doc, Nothing, ""))
        Return newType
    End Function

    ''' <summary>
    ''' 创建梁类型elementType。
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewBeamType(ByVal doc As Document, ByVal TypeName As String, ByVal B As Double, ByVal H As Double, ByVal spanStr As String) As FamilySymbol
        ' Builds a CX矩形梁 type whose name, from TextUtil.CreateBeamName, includes the span string,
        ' while only the section sizes reach the parameters b and h; a 300 by 600 section is
        ' written as 0.9843 and 1.9685 ft. Two calls differing only in spanStr therefore request
        ' differently named types with the same section.
        Dim typeN As String = TextUtil.CreateBeamName(TypeName, B, H, spanStr)
        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX矩形梁", typeN)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "b")
        t_Parameter.Set(B / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "h")
        t_Parameter.Set(H / 304.8)
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建承台梁
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName"></param>
    ''' <param name="B"></param>
    ''' <param name="H"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewFoundationBeamType(ByVal doc As Document, ByVal TypeName As String, ByVal B As Double, ByVal H As Double, ByVal spanStr As String) As FamilySymbol
        ' Same steps as NewBeamType applied to the CX基础梁 family, with the span string again used
        ' only in the name.
        Dim typeN As String = TextUtil.CreateBeamName(TypeName, B, H, spanStr)
        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX基础梁", typeN)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "b")
        t_Parameter.Set(B / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "h")
        t_Parameter.Set(H / 304.8)
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建新的一阶独基类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName"></param>
    ''' <param name="a1"></param>
    ''' <param name="b1"></param>
    ''' <param name="h1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewIFTypeFirst(ByVal doc As Document, ByVal TypeName As String, ByVal a1 As Double, ByVal b1 As Double, ByVal h1 As Double, Optional ByVal bAddSuffix As String = "") As FamilySymbol
        ' Builds a one-step isolated footing type of the CX独基一阶 family. The name from
        ' TextUtil.CreateRectBaseName uses only a1 and b1, so footings with the same plan size but
        ' a different h1 get the same name unless bAddSuffix tells them apart; a non-empty
        ' bAddSuffix is appended to the generated name as is. The three sizes are written to H1,
        ' A1 and B1 in feet.
        Dim typeN As String = TextUtil.CreateRectBaseName(TypeName, a1, b1)
        If Not String.IsNullOrEmpty(bAddSuffix) Then
            typeN &= bAddSuffix
        End If
        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX独基一阶", typeN)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H1")
        t_Parameter.Set(h1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A1")
        t_Parameter.Set(a1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B1")
        t_Parameter.Set(b1 / 304.8)
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建新的二阶独基类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName"></param>
    ''' <param name="a1"></param>
    ''' <param name="b1"></param>
    ''' <param name="h1"></param>
    ''' <param name="a2"></param>
    ''' <param name="b2"></param>
    ''' <param name="h2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewIFTypeSecond(ByVal doc As Document, ByVal TypeName As String, ByVal a1 As Double, ByVal b1 As Double, ByVal h1 As Double, ByVal a2 As Double, ByVal b2 As Double, ByVal h2 As Double, Optional ByVal bAddSuffix As String = "") As FamilySymbol
        ' Two-step footing of the CX独基二阶 family: the naming and suffix rule of NewIFTypeFirst,
        ' then six size parameters, each converted from millimetres to feet. The second-step sizes
        ' a2, b2 and h2 do not affect the name.
        Dim typeN As String = TextUtil.CreateRectBaseName(TypeName, a1, b1)
        If Not String.IsNullOrEmpty(bAddSuffix) Then
            typeN &= bAddSuffix
        End If
        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX独基二阶", typeN)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H1")
        t_Parameter.Set(h1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A1")
        t_Parameter.Set(a1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B1")
        t_Parameter.Set(b1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A2")
        t_Parameter.Set(a2 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B2")
        t_Parameter.Set(b2 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H2")
        t_Parameter.Set(h2 / 304.8)
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建新的坡型独基类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName"></param>
    ''' <param name="a1"></param>
    ''' <param name="b1"></param>
    ''' <param name="h1"></param>
    ''' <param name="a2"></param>
    ''' <param name="b2"></param>
    ''' <param name="h2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewIFTypeSlope(ByVal doc As Document, ByVal TypeName As String, ByVal a1 As Double, ByVal b1 As Double, ByVal h1 As Double, ByVal a2 As Double, ByVal b2 As Double, ByVal h2 As Double, Optional ByVal bAddSuffix As String = "") As FamilySymbol
        ' Sloped footing of the CX独基坡型 family, with the same six parameters and naming rule as
        ' NewIFTypeSecond; only the family differs, so how A2, B2 and H2 shape the footing is
        ' decided by that family.
        Dim typeN As String = TextUtil.CreateRectBaseName(TypeName, a1, b1)
        If Not String.IsNullOrEmpty(bAddSuffix) Then
            typeN &= bAddSuffix
        End If

        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX独基坡型", typeN)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H1")
        t_Parameter.Set(h1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A1")
        t_Parameter.Set(a1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B1")
        t_Parameter.Set(b1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A2")
        t_Parameter.Set(a2 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B2")
        t_Parameter.Set(b2 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H2")
        t_Parameter.Set(h2 / 304.8)
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建新的倒棱台独基类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName"></param>
    ''' <param name="a1"></param>
    ''' <param name="b1"></param>
    ''' <param name="h1"></param>
    ''' <param name="a2"></param>
    ''' <param name="b2"></param>
    ''' <param name="h2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewIFTypeInvertedPrism(ByVal doc As Document, ByVal TypeName As String, ByVal a1 As Double, ByVal b1 As Double, ByVal h1 As Double, ByVal a2 As Double, ByVal b2 As Double, ByVal h2 As Double, Optional ByVal bAddSuffix As String = "") As FamilySymbol
        ' Inverted-frustum footing of the CX独基倒棱台 family, built with the same six parameters and
        ' naming rule as NewIFTypeSecond.
        Dim typeN As String = TextUtil.CreateRectBaseName(TypeName, a1, b1)
        If Not String.IsNullOrEmpty(bAddSuffix) Then
            typeN &= bAddSuffix
        End If

        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX独基倒棱台", typeN)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H1")
        t_Parameter.Set(h1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A1")
        t_Parameter.Set(a1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B1")
        t_Parameter.Set(b1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A2")
        t_Parameter.Set(a2 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B2")
        t_Parameter.Set(b2 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H2")
        t_Parameter.Set(h2 / 304.8)
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建新的三阶独基类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeName"></param>
    ''' <param name="a1"></param>
    ''' <param name="b1"></param>
    ''' <param name="h1"></param>
    ''' <param name="a2"></param>
    ''' <param name="b2"></param>
    ''' <param name="h2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewIFTypeThired(ByVal doc As Document, ByVal TypeName As String, ByVal a1 As Double, ByVal b1 As Double, ByVal h1 As Double, ByVal a2 As Double, ByVal b2 As Double, ByVal h2 As Double, ByVal a3 As Double, ByVal b3 As Double, ByVal h3 As Double, Optional ByVal bAddSuffix As String = "") As FamilySymbol
        ' Three-step footing of the CX独基三阶 family: the steps of NewIFTypeSecond plus A3, B3 and
        ' H3, nine size parameters in all, with the name still based only on a1 and b1 and the
        ' optional suffix.
        Dim typeN As String = TextUtil.CreateRectBaseName(TypeName, a1, b1)
        If Not String.IsNullOrEmpty(bAddSuffix) Then
            typeN &= bAddSuffix
        End If
        Dim newType As FamilySymbol = CreateDetailElement.NewFamilySymbol(doc, "CX独基三阶", typeN)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H1")
        t_Parameter.Set(h1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A1")
        t_Parameter.Set(a1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B1")
        t_Parameter.Set(b1 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A2")
        t_Parameter.Set(a2 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B2")
        t_Parameter.Set(b2 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H2")
        t_Parameter.Set(h2 / 304.8)

        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "A3")
        t_Parameter.Set(a3 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "B3")
        t_Parameter.Set(b3 / 304.8)
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "H3")
        t_Parameter.Set(h3 / 304.8)
        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 创建异型独基elementType
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewIFTypeSpecial(ByVal doc As Document, ByVal TypeName As String, ByVal curveA As CurveArray, ByVal h1 As Double) As FamilySymbol
        ' Builds a footing type from a closed profile through CreateDetailElement.NewDLJCType_YX
        ' and sets its thickness parameter 厚度 from h1 in feet; as with NewSpecialColumType, the
        ' name comes from the type name alone.
        Dim typeN As String = TextUtil.CreateSpecialPoleName(TypeName)
        Dim newType As FamilySymbol = CreateDetailElement.NewDLJCType_YX(doc, doc.Application, curveA, typeN, True)
        If newType Is Nothing Then Return Nothing
        Dim t_Parameter As Parameter
        t_Parameter = RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "厚度")
        t_Parameter.Set(h1 / 304.8)

        If Not newType.IsActive Then newType.Activate()
        Return newType
    End Function

    ''' <summary>
    ''' 新建板筋类型
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewBoardRebarType(ByVal param As DrawParamBoardRebar, ByVal boardType As String, ByVal tctype As String) As FamilySymbol
        ' Creates a slab rebar type for one rebar code: BMJ, BDJ, BWDJ, BFJ or KBMJ each choose a
        ' type prefix, a family name and a property entity. The family's symbols go to
        ' CreateDetailElement.NewBjType, the result is tagged with the entity, 板类型 = 现浇板 and its
        ' 构件类型, and finally renamed to param.Name & "-" & param.BoardRebarBz, the key GetBJSymbol
        ' searches by. Any exception is replaced by an ArgumentException with the message 新建类型异常,
        ' so the original cause is not passed on.
        Dim resId As ElementId = Nothing
        Try
            '板的种类，钢筋种类，钢筋种类概括
            Dim boardTypeName As String = ""
            Dim boardRebarName As String = ""
            Dim tctypeNumber = 0   '默认为单挑
            Dim bmjent As Entity = Nothing
            Select Case boardType
                Case "BMJ"
                    boardTypeName = "BMJ"
                    boardRebarName = "板面筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板面筋.ToString, param.Doc)
                Case "BDJ"
                    boardTypeName = "BDJ"
                    boardRebarName = "板底筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板底筋.ToString, param.Doc)
                Case "BWDJ"
                    '20220719,新增 
                    boardTypeName = "BWDJ"
                    boardRebarName = "板温度筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板温度筋.ToString, param.Doc)
                Case "BFJ"
                    boardTypeName = "BFJ"
                    ' A BFJ request needs a 单挑 or 双挑 cantilever kind; in VB a Nothing string also
                    ' compares equal to "", so a call whose tctype is Nothing returns Nothing here
                    ' as well.
                    If tctype = "" Then Return Nothing
                    boardRebarName = "板负筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板负筋.ToString, param.Doc)
                Case "KBMJ"
                    boardTypeName = "KBMJ"
                    boardRebarName = "跨板面筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.跨板面筋.ToString, param.Doc)
            End Select
            Dim symbollist As New List(Of Element)
            Dim newSymbolList As New List(Of FamilySymbol)
            Dim newSymbol As Element = Nothing
            Dim curSymbol As ElementType = Nothing
            ' Every GetFamily call below passes this 板筋族 name together with the specific rebar
            ' family name.
            Dim FamilyName As String = "板筋族"

            If boardRebarName = "板负筋" Then
                If boardTypeName = "BFJ" Then
                    ' For negative rebar the cantilever kind picks the family, 单挑板负筋 or 双挑板负筋, and
                    ' boardRebarName is switched to that name so the 构件类型 written later records
                    ' which kind was made. Any other tctype leaves symbollist empty, so no type is
                    ' created.
                    If tctype = "单挑" Then
                        Dim bfjfamily As Family = CreateDetailElement.GetFamily(param.Doc, FamilyName, "单挑板负筋")
                        symbollist = RevitVersionClass.GetFamilySymbols(bfjfamily)
                        boardRebarName = "单挑板负筋"
                        ' Indexing item 0 throws when the family has no types; the Catch below
                        ' turns that into the ArgumentException.
                        curSymbol = symbollist(0)
                    ElseIf tctype = "双挑" Then
                        Dim bfjfamily As Family = CreateDetailElement.GetFamily(param.Doc, FamilyName, "双挑板负筋")
                        Dim templist = RevitVersionClass.GetFamilySymbols(bfjfamily)
                        symbollist.AddRange(templist)
                        boardRebarName = "双挑板负筋"
                        curSymbol = templist(0)
                    End If
                End If
            Else
                ' The other codes look up the family named by boardRebarName directly; a boardType
                ' outside the five codes leaves boardRebarName empty for this lookup.
                Dim family As Family = CreateDetailElement.GetFamily(param.Doc, FamilyName, boardRebarName)
                symbollist = RevitVersionClass.GetFamilySymbols(family)
                If symbollist.Count > 0 Then curSymbol = symbollist(0)
            End If

            ' 创建对应类型的板筋族类型
            If symbollist.Count > 0 Then
                ' NewBjType receives the code prefix and the family's existing symbols and returns
                ' the new type; a Nothing result makes the loop below return Nothing without
                ' tagging anything.
                newSymbol = CreateDetailElement.NewBjType(param.Doc, boardTypeName, symbollist)
                newSymbolList.Add(newSymbol)
                For Each symbol In newSymbolList
                    If symbol Is Nothing Then
                        Return Nothing
                    End If
                    RevitDBOClass.AddProperty(symbol, bmjent)
                    ' The 板类型 value 现浇板 is what GetBJSymbolList filters on, so this tag is what
                    ' lets later GetBJSymbol calls find the type again instead of creating another
                    ' one.
                    RevitDBOClass.SetPropertyValue(symbol, EntityPropertyNameEnum.板类型, "现浇板", param.Doc)
                    RevitDBOClass.SetPropertyValue(symbol, EntityPropertyNameEnum.构件类型, boardRebarName, param.Doc)
                    resId = symbol.Id
                Next
            End If
            ' If symbollist was empty, resId is still Nothing when the type is fetched and renamed
            ' here.
            Dim resType As Element = param.Doc.GetElement(resId)
            ' The name doubles as the lookup key in GetBJSymbol: for param.Name B1 and
            ' param.BoardRebarBz C8@200 it becomes B1-C8@200, and the same text is then copied
            ' into 钢筋名称.
            resType.Name = param.Name & "-" & param.BoardRebarBz
            resType.LookupParameter("钢筋名称").Set(resType.Name)
            resType.LookupParameter("钢筋型号（类型）").Set(param.BoardRebarBz)

        Catch ex As Exception
            ' Callers see only the fixed ArgumentException; document changes made before the
            ' failure are not undone here, since the transaction belongs to the caller.
            resId = Nothing
            Throw New ArgumentException("新建类型异常")
        End Try
        ' The created type is looked up again by id and converted to FamilySymbol for the caller.
        Dim mType As FamilySymbol = Nothing
        If resId IsNot Nothing Then
            mType = param.Doc.GetElement(resId)
        End If
        Return mType
    End Function

    ''' <summary>
    ''' 新建筏板筋类型
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewRaftRebarType(ByVal param As DrawParamBoardRebar, ByVal boardType As String, ByVal tctype As String) As FamilySymbol
        ' Raft counterpart of NewBoardRebarType: five codes, with ZJCJ in place of BWDJ, map to
        ' raft type codes and families under the 筏板筋族 name, and the type is tagged 板类型 = 筏板基础 so
        ' GetRaftBJSymbolList can tell raft rebar from slab rebar. The type keeps the name
        ' NewBjType gave it, and that name is copied into 钢筋名称. Negative and cross-slab raft types
        ' also get 实体位置 chosen from param.Loction. Exceptions are replaced by the same
        ' ArgumentException.
        Dim resId As ElementId = Nothing
        Try
            '板的种类，钢筋种类，钢筋种类概括
            Dim boardTypeName As String = ""
            Dim boardRebarName As String = ""
            Dim tctypeNumber = 0   '默认为单挑
            Dim bmjent As Entity = Nothing
            Select Case boardType
                Case "BMJ"
                    boardTypeName = "FBMJ"
                    boardRebarName = "筏板面筋"
                    ' Except for ZJCJ, the raft codes reuse the slab entity classes, so the 板类型
                    ' tag written below is what separates raft types from slab types.
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板面筋.ToString, param.Doc)
                Case "BDJ"
                    boardTypeName = "FBDJ"
                    boardRebarName = "筏板底筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板底筋.ToString, param.Doc)
                Case "ZJCJ"
                    '20220713,新增
                    boardTypeName = "FBZJCJ"
                    boardRebarName = "中间层筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.中间层筋.ToString, param.Doc)
                Case "BFJ"
                    '20220705
                    boardTypeName = "FBFJ"
                    If tctype = "" Then Return Nothing
                    boardRebarName = "筏板负筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板负筋.ToString, param.Doc)
                Case "KBMJ"
                    boardTypeName = "FBKBSLJ"
                    boardRebarName = "跨板受力筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.跨板面筋.ToString, param.Doc)
            End Select
            Dim symbollist As New List(Of Element)
            Dim newSymbolList As New List(Of FamilySymbol)
            Dim newSymbol As Element = Nothing
            Dim curSymbol As ElementType = Nothing
            Dim FamilyName As String = "筏板筋族"     '筏板筋族

            ' The cantilever kind selects 单挑筏板负筋 or 双挑筏板负筋 exactly as NewBoardRebarType does for
            ' slabs, and any other tctype leaves symbollist empty.
            If boardRebarName = "筏板负筋" Then
                If boardTypeName = "FBFJ" Then
                    If tctype = "单挑" Then
                        '20220705，新增
                        Dim bfjfamily As Family = CreateDetailElement.GetFamily(param.Doc, FamilyName, "单挑筏板负筋")
                        symbollist = RevitVersionClass.GetFamilySymbols(bfjfamily)
                        boardRebarName = "单挑筏板负筋"
                        curSymbol = symbollist(0)
                    ElseIf tctype = "双挑" Then
                        '20220705，新增
                        Dim bfjfamily As Family = CreateDetailElement.GetFamily(param.Doc, FamilyName, "双挑筏板负筋")
                        Dim temp = RevitVersionClass.GetFamilySymbols(bfjfamily)
                        symbollist.AddRange(temp)
                        boardRebarName = "双挑筏板负筋"
                        curSymbol = temp(0)
                    End If
                End If
            Else
                Dim family As Family = CreateDetailElement.GetFamily(param.Doc, FamilyName, boardRebarName)
                symbollist = RevitVersionClass.GetFamilySymbols(family)
                If symbollist.Count > 0 Then curSymbol = symbollist(0)
            End If

            If symbollist.Count > 0 Then
                newSymbol = CreateDetailElement.NewBjType(param.Doc, boardTypeName, symbollist)
                newSymbolList.Add(newSymbol)
                For Each symbol In newSymbolList
                    If symbol Is Nothing Then
                        Return Nothing
                    End If
                    RevitDBOClass.AddProperty(symbol, bmjent)
                    RevitDBOClass.SetPropertyValue(symbol, EntityPropertyNameEnum.板类型, "筏板基础", param.Doc)
                    RevitDBOClass.SetPropertyValue(symbol, EntityPropertyNameEnum.构件类型, boardRebarName, param.Doc)
                    resId = symbol.Id
                Next
            End If
            Dim resType As Element = param.Doc.GetElement(resId)
            ' Only negative (FBFJ) and cross-slab (FBKBSLJ) raft types get a position choice: 实体位置
            ' is a family-type parameter whose allowed values come from
            ' GetFamilyTypeParameterValues. Of the first two allowed types, the first whose name
            ' occurs in param.Loction is set and the loop stops; when neither matches, the
            ' parameter keeps its value. With fewer than two allowed values and no match on the
            ' first, the index throws and the ArgumentException follows.
            If boardTypeName = "FBFJ" OrElse boardTypeName = "FBKBSLJ" Then
                Dim t_Family As Family = CType(resType, FamilySymbol).Family
                For Each ParamId As Parameter In resType.Parameters
                    If ParamId.Definition.Name = "实体位置" Then
                        Dim allTypeParamID = t_Family.GetFamilyTypeParameterValues(ParamId.Id)
                        Dim loctionlist As List(Of ElementId) = allTypeParamID.ToList
                        ' Matching is a substring test on param.Loction, checked against candidate
                        ' 0 before candidate 1, so when both names occur in the text candidate 0
                        ' wins.
                        If param.Loction.Contains(param.Doc.GetElement(loctionlist(0)).Name) Then
                            ParamId.Set(loctionlist(0))
                            Exit For
                        End If
                        If param.Loction.Contains(param.Doc.GetElement(loctionlist(1)).Name) Then
                            ParamId.Set(loctionlist(1))
                            Exit For
                        End If
                    End If
                Next
            End If
            resType.LookupParameter("钢筋名称").Set(resType.Name)
            resType.LookupParameter("钢筋型号（类型）").Set(param.BoardRebarBz)

        Catch ex As Exception
            resId = Nothing
            Throw New ArgumentException("新建类型异常")
        End Try
        Dim mType As FamilySymbol = Nothing
        If resId IsNot Nothing Then
            mType = param.Doc.GetElement(resId)
        End If
        Return mType
    End Function

#End Region

#Region "创建"
    ''' <summary>
    ''' 通用的创建结构柱的方法
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DrawColumn(ByVal param As DrawParamColumn) As FamilyInstance
        '柱子的底部标高必须存在
        Dim ColumnHeight As Double = 0
        ' Places a column of param.Symbol, optionally mirrored and rotated, classifies it, and
        ' then applies optional bottom and top offsets. The bottom level must be set; ColumnHeight
        ' is the level-to-level height, or 3000 mm (9.8425 ft) when there is no top level, and it
        ' is also the Z of the insertion point. param.Rotate is in degrees and converted to
        ' radians, so 90 becomes π/2. Unlike the beam and wall functions, TopHeight and
        ' BottomHeight are divided by 304.8 directly, so they are read as millimetres.
        Dim m_BottomLevle As Level = param.BottomLevel
        Dim m_TopLevel As Level = param.TopLevel
        If m_TopLevel Is Nothing Then
            ColumnHeight = 3000 / 304.8  '3米
        Else
            ColumnHeight = m_TopLevel.Elevation - m_BottomLevle.Elevation
        End If

        Dim doc As Document = param.Doc
        Dim insertpt As New XYZ(param.InsertPt.X, param.InsertPt.Y, ColumnHeight)
        Dim res As Element = Nothing
        ' Mirroring places the column unrotated, mirrors it about the insertion point, deletes the
        ' original and fetches the copy with GetMirrorElement, which takes the FamilyInstance with
        ' the highest id; the rotation is applied to the copy afterwards, so the mirror always
        ' comes before the rotation.
        If param.IsMirror Then
            Dim oriId As ElementId = CreateDetailElement.NewColumn(doc, param.Symbol, insertpt, 0, m_BottomLevle, m_TopLevel, 0, 0, False)
            Dim oriele As Element = doc.GetElement(oriId)
            RevitLibIxreVik.RevitClass.MirrorElement(doc, oriele, insertpt)
            doc.Delete(oriId)
            Dim retcol As Element = GetMirrorElement(doc)
            CustomRevitMethod.RotateElement(doc, retcol, param.Rotate / 180 * Math.PI)
            res = retcol
        Else
            Dim resId As ElementId = CreateDetailElement.NewColumn(doc, param.Symbol, insertpt, param.Rotate / 180 * Math.PI, m_BottomLevle, m_TopLevel, 0, 0, False)
            If resId IsNot Nothing Then
                res = param.Doc.GetElement(resId)
            End If
        End If

        ' A failed placement returns Nothing before any classification or offset is written.
        If res Is Nothing Then Return Nothing

        '设置对应的分类类型
        If param.HasClassifyType Then
            ' 获取分类类型
            '添加属性
            SetCptTypeProperty(param.Doc, param.Symbol, param.ClassifyType)
            ' Both the type and the placed column are classified, so the type and each of its
            ' instances carry the same 构件类型; SetCptTypeProperty skips the write when the stored
            ' value already matches.
            SetCptTypeProperty(param.Doc, res, param.ClassifyType)
        Else

            ' Without a caller classification, the 柱 manager of m_Mgr is consulted with the symbol
            ' name and 框架柱 as the starting value; whatever classifyType holds after IsMappingType
            ' is what gets stored, and the call's return value is not used.
            Dim typeManager = m_Mgr.GetTypeManager("柱")
            Dim classifyType = "框架柱"
            typeManager.IsMappingType(param.Symbol.Name, classifyType)
            SetCptTypeProperty(param.Doc, param.Symbol, classifyType)
            SetCptTypeProperty(param.Doc, res, classifyType)
        End If
        ' With both heights 0 the column keeps the offsets it was created with and is returned as
        ' is.
        If param.TopHeight = 0 AndAlso param.BottomHeight = 0 Then
            Return res
        Else
            '创建  标高到顶 而且每根柱子不一样时
            Dim StartOffset As Double = param.BottomHeight / 304.8 - param.BottomLevel.Elevation
            ' StartOffset is the requested bottom minus the bottom level elevation: BottomHeight
            ' 3600 mm over a level at 3000 mm (9.8425 ft) gives 11.8110 - 9.8425 = 1.9685 ft. A
            ' zero offset is left unwritten.
            If StartOffset <> 0 Then RevitVersionClass.GetElemParameter(res, "底部偏移").Set(StartOffset)

            Dim EndOffset As Double
            ' With a top level, EndOffset is measured from that level the same way: TopHeight 6300
            ' mm over a level at 6000 mm gives 20.6693 - 19.6850 = 0.9843 ft. Without one, it is
            ' TopHeight minus the sum of the bottom height and StartOffset, all in feet.
            If param.TopLevel IsNot Nothing Then   '存在标高
                EndOffset = param.TopHeight / 304.8 - param.TopLevel.Elevation
            Else    '顶部不存在标高
                EndOffset = param.TopHeight / 304.8 - (param.BottomHeight / 304.8 + StartOffset)
            End If
            If EndOffset <> 0 Then RevitVersionClass.GetElemParameter(res, "顶部偏移").Set(EndOffset)

            ' 返回创建的柱子
            Return res
        End If
    End Function

    ''' <summary>
    ''' 绘制独立基础
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DrawIF(ByVal param As DrawParamIF) As FamilyInstance
        ' Places an isolated footing of param.Symbol at the bottom level elevation, mirrored and
        ' rotated like DrawColumn, then writes its cut-start level and tags the type and the
        ' instance with the same classification.
        Dim doc As Document = param.Doc
        Dim height As Double = param.BottomLevel.Elevation
        Dim insretPt As New XYZ(param.InsertPt.X, param.InsertPt.Y, height)
        '启切标高    mm
        Dim tolevel As Double = (param.TopOfferLevle * 1000) / 304.8 - param.BottomLevel.Elevation   '天正存在切起标高
        Dim res As Element = Nothing
        ' Mirror handling follows DrawColumn: place unrotated, mirror about the insertion point,
        ' delete the original, fetch the newest FamilyInstance and rotate it by param.Rotate
        ' degrees.
        If param.IsMirror Then
            Dim resId As ElementId = CreateDetailElement.NewDLJC(doc, param.Symbol, insretPt, 0, param.BottomLevel)
            Dim element As Element = doc.GetElement(resId)
            RevitLibIxreVik.RevitClass.MirrorElement(doc, element, insretPt)
            doc.Delete(resId)
            Dim retIF As Element = GetMirrorElement(doc)
            CustomRevitMethod.RotateElement(doc, retIF, param.Rotate / 180 * Math.PI)
            res = retIF
        Else
            Dim resId As ElementId = CreateDetailElement.NewDLJC(doc, param.Symbol, insretPt, param.Rotate / 180 * Math.PI, param.BottomLevel)
            If resId IsNot Nothing Then
                res = doc.GetElement(resId)
            End If
        End If

        '设置启切标高
        If res Is Nothing Then Return Nothing
        ' The cut-start value goes to the parameter addressed by this numeric BuiltInParameter
        ' value; when the element has no such parameter the value is dropped without error.
        Dim TopOfferProperty As Parameter = res.Parameter(CType(-1001364, BuiltInParameter))
        If TopOfferProperty IsNot Nothing Then
            TopOfferProperty.Set(tolevel)
        End If

        Dim m_classifyType = Nothing
        ' Without a classify type the footing takes the fixed 独立基础(桩承台). Otherwise param.ClassifyType is
        ' used as passed.
        If Not param.HasClassifyType Then
            m_classifyType = "独立基础(桩承台)"
        Else
            '20220819 增加回调
            m_classifyType = param.ClassifyType
        End If

        '添加到revit中
        SetCptTypeProperty(param.Doc, param.Symbol, m_classifyType)
        SetCptTypeProperty(param.Doc, res, m_classifyType)

        Return res
    End Function

    ''' <summary>
    ''' 绘制结构梁
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DrawBeam(ByVal param As DrawParamBeam) As FamilyInstance
        ' Draws a structural beam along param.Location on the top level, rejecting curves shorter
        ' than 0.01 ft before anything is created. Start and end offsets arrive in metres: 0.05 m
        ' becomes 50 mm and then 0.1640 ft. When no classification is given, the stored properties
        ' of both the symbol and the beam are cleared first, so the 梁 mapping from m_Mgr, starting
        ' at 框架梁, is written fresh instead of being skipped by SetCptTypeProperty. The analytical
        ' model parameter is handled last.
        If param.Location.Length < 0.01 Then Return Nothing
        Dim doc As Document = param.Doc
        Dim resId As ElementId = CreateDetailElement.NewBeam(doc, param.Symbol, param.Location, param.TopLevel)
        If resId Is Nothing Then Return Nothing

        Dim resFI As FamilyInstance = TryCast(doc.GetElement(resId), FamilyInstance)

        Dim StStarF As Double = param.StartOffset * 1000 / 304.8
        Dim EdOffsetF As Double = param.EndOffset * 1000 / 304.8

        ' 设置起点标高偏差
        RevitLibIxreVik.RevitVersionClass.GetElemParameter(resFI, "起点标高偏移").Set(StStarF)
        ' 设置终点标高偏差
        RevitLibIxreVik.RevitVersionClass.GetElemParameter(resFI, "终点标高偏移").Set(EdOffsetF)

        '对应的分类类型
        If param.HasClassifyType Then
            SetCptTypeProperty(param.Doc, param.Symbol, param.ClassifyType)
            SetCptTypeProperty(param.Doc, resFI, param.ClassifyType)
        Else
            Dim typeManager = m_Mgr.GetTypeManager("梁")
            Dim classifyType = "框架梁"
            RevitLibIxreVik.RevitDBOClass.ClearProperty(param.Symbol)
            RevitLibIxreVik.RevitDBOClass.ClearProperty(resFI)
            typeManager.IsMappingType(param.Symbol.Name, classifyType)
            SetCptTypeProperty(param.Doc, param.Symbol, classifyType)
            SetCptTypeProperty(param.Doc, resFI, classifyType)
        End If
        SetAnalyticalModel(doc, resFI)
        Return resFI
    End Function

    ''' <summary>
    ''' Foundation beam counterpart of DrawBeam: hosted on param.BottomLevel instead of the top
    ''' level, with the same metre-based end offsets, and classified 基础梁 when no classification is
    ''' passed, without consulting m_Mgr or clearing existing properties.
    ''' </summary>
    Public Shared Function DrawFoundationBeam(ByVal param As DrawParamBeam) As FamilyInstance
        If param.Location.Length < 0.01 Then Return Nothing
        Dim doc As Document = param.Doc
        Dim resId As ElementId = CreateDetailElement.NewBeam(doc, param.Symbol, param.Location, param.BottomLevel)
        If resId Is Nothing Then Return Nothing

        Dim resFI As FamilyInstance = TryCast(doc.GetElement(resId), FamilyInstance)

        Dim StStarF As Double = param.StartOffset * 1000 / 304.8
        Dim EdOffsetF As Double = param.EndOffset * 1000 / 304.8

        ' 设置起点标高偏差
        RevitLibIxreVik.RevitVersionClass.GetElemParameter(resFI, "起点标高偏移").Set(StStarF)
        ' 设置终点标高偏差
        RevitLibIxreVik.RevitVersionClass.GetElemParameter(resFI, "终点标高偏移").Set(EdOffsetF)

        '对应的分类类型
        If param.HasClassifyType Then
            SetCptTypeProperty(param.Doc, param.Symbol, param.ClassifyType)
            SetCptTypeProperty(param.Doc, resFI, param.ClassifyType)
        Else
            Dim classifyType = "基础梁"
            SetCptTypeProperty(param.Doc, param.Symbol, classifyType)
            SetCptTypeProperty(param.Doc, resFI, classifyType)
        End If
        SetAnalyticalModel(doc, resFI)
        Return resFI
    End Function

    ''' <summary>
    ''' 绘制轴网图元
    ''' </summary>
    ''' <param name="gridType">轴网图元类型</param>
    ''' <param name="location">轴网曲线</param>
    ''' <param name="name">轴网名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DrawAxis(ByVal doc As Document, ByVal gridType As GridType, ByVal location As Curve, ByVal name As String) As Grid
        ' Creates a grid along location, switches it to gridType and names it, appending a counter
        ' until Revit accepts the name. The grid already exists when the checks for a missing
        ' curve or a Nothing name return Nothing, so in those cases it stays in the document
        ' without being named by this function.
        Dim res As Grid = RevitVersionClass.NewGrid(doc, location, True, 0, 100)
        If res Is Nothing Then Return Nothing
        '设置类型
        res.ChangeTypeId(gridType.Id)
        If res.Curve Is Nothing Then Return Nothing
        If name Is Nothing Then Return Nothing
        Dim newname As String = name
        ' The suffix accumulates instead of replacing the previous one: if A is taken the next try
        ' is A_1, then A_1_2, then A_1_2_3. Any exception from the name assignment, not only a
        ' duplicate name, leads to another try.
        Dim i As Integer = 1
        While True
            Dim flag As Boolean = False
            Try
                res.Name = newname
            Catch ex As Exception
                newname = newname & "_" & i
                flag = True
            End Try
            If flag Then
                i = i + 1
            Else
                Exit While
            End If
        End While

        Return res
    End Function

    ''' <summary>
    ''' 绘制板
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DrawBoard(ByVal param As DrawParamBoard) As Floor
        ' A profile of fewer than two curves is rejected before any type is made. Ramps go through
        ' RevitVersionClass.NewSlab with the axis from AxisSPt to AxisEPt and param.slope; other
        ' boards go through NewFloor on the top level. param.Offset is in millimetres and written
        ' to 自标高的高度偏移, so 100 gives 0.3281 ft above the level.
        If param.Prolefile Is Nothing OrElse param.Prolefile.Size < 2 Then
            Return Nothing
        End If

        Dim doc As Document = param.Doc
        Dim typename = TextUtil.CreateBoardName(param.Name, param.Thick)

        ' The floor type is requested with the thickness in feet and the name from
        ' TextUtil.CreateBoardName; a 120 mm slab is 0.3937 ft thick.
        Dim flootTypeid As FloorType = RevitLibIxreVik.CreateDetailElement.NewFloorType(param.Doc, param.Thick / 304.8, typename, False)
        If flootTypeid Is Nothing Then Return Nothing
        Dim res As Floor
        If param.IsRamp Then
            ' Line.CreateBound rejects points closer than Revit's short-curve tolerance, so a ramp
            ' needs two distinct axis points.
            Dim axisLine As Line = Autodesk.Revit.DB.Line.CreateBound(param.AxisSPt, param.AxisEPt)
            res = RevitVersionClass.NewSlab(doc, param.Prolefile, param.TopLevel, flootTypeid, axisLine, param.slope, True)
        Else
            res = RevitVersionClass.NewFloor(param.Doc, param.Prolefile, flootTypeid, param.TopLevel, True)
            If res Is Nothing Then Return Nothing
        End If

        SetAnalyticalModel(doc, res)
        RevitVersionClass.GetElemParameter(res, "自标高的高度偏移").Set(param.Offset / 304.8)

        If param.HasClassifyType Then
            SetCptTypeProperty(param.Doc, flootTypeid, param.ClassifyType)
            SetCptTypeProperty(param.Doc, res, param.ClassifyType)
        Else
            ' Without a caller classification a board is classified 现浇板; no mapping from m_Mgr is
            ' used.
            SetCptTypeProperty(param.Doc, flootTypeid, "现浇板")
            SetCptTypeProperty(param.Doc, res, "现浇板")
        End If
        Return res
    End Function

    ''' <summary>
    ''' Draws a raft slab on the bottom level from a profile of at least three curves. A ramp uses
    ''' an ordinary floor type and NewSlab like DrawBoard; otherwise NewFoundationSlabType makes the
    ''' type and NewFoundationSlab the slab with an upward normal. The default classification is
    ''' 筏板基础, and param.Offset is again millimetres converted to feet.
    ''' </summary>
    Public Shared Function DrawRFBoard(ByVal param As DrawParamBoard) As Floor
        If param.Prolefile Is Nothing OrElse param.Prolefile.Size < 3 Then
            Return Nothing
        End If
        Dim doc As Document = param.Doc
        Dim typename = TextUtil.CreateBoardName(param.Name, param.Thick)
        Dim flootTypeid As FloorType
        Dim slab As Floor
        If param.IsRamp Then
            flootTypeid = CreateDetailElement.NewFloorType(param.Doc, param.Thick / 304.8, typename, False)
            If flootTypeid Is Nothing Then Return Nothing
            Dim axisLine As Line = Autodesk.Revit.DB.Line.CreateBound(param.AxisSPt, param.AxisEPt)
            slab = RevitVersionClass.NewSlab(doc, param.Prolefile, param.BottomLevel, flootTypeid, axisLine, param.slope, True)
        Else
            '默认处理方式
            flootTypeid = CreateDetailElement.NewFoundationSlabType(param.Doc, typename, param.Thick / 304.8, False)
            If flootTypeid Is Nothing Then Return Nothing
            slab = RevitVersionClass.NewFoundationSlab(param.Doc, param.Prolefile, flootTypeid, param.BottomLevel, True, XYZ.BasisZ)
        End If


        SetAnalyticalModel(doc, slab)
        RevitVersionClass.GetElemParameter(slab, "自标高的高度偏移").Set(param.Offset / 304.8)

        If param.HasClassifyType Then
            SetCptTypeProperty(param.Doc, flootTypeid, param.ClassifyType)
            SetCptTypeProperty(param.Doc, slab, param.ClassifyType)
        Else
            SetCptTypeProperty(param.Doc, flootTypeid, "筏板基础")
            SetCptTypeProperty(param.Doc, slab, "筏板基础")
        End If
        Return slab
    End Function


    ''' <summary>
    ''' 绘制新的门窗洞图元
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks>20220813 制作门窗及洞口一体化功能</remarks>
    Public Shared Function DrawDoorWindowHole(ByVal param As DrawParamMCD) As FamilyInstance
        ' Places a door, window or opening of param.Symbol in the host element named by
        ' param.HostId, at the insertion point raised to the bottom level elevation, and returns
        ' Nothing when the host no longer exists. The sill height 底高度 starts from the host's 底部偏移
        ' and adds param.WindowHeight in millimetres when that is nonzero: a host offset of 0.5 ft
        ' and WindowHeight 900 give 0.5 + 2.9528 = 3.4528 ft. The default classification 门 is
        ' refined by the 门窗洞 mapping of m_Mgr using the symbol name.
        Dim doc As Document = param.Doc
        Dim hostEle As Element = doc.GetElement(param.HostId)
        If hostEle Is Nothing Then Return Nothing
        Dim MCLevel As Level = param.BottomLevel
        Dim location As XYZ = New XYZ(param.InsertPt.X, param.InsertPt.Y, MCLevel.Elevation)
        Dim resFI As FamilyInstance = doc.Create.NewFamilyInstance(location, param.Symbol, hostEle, MCLevel, Autodesk.Revit.DB.Structure.StructuralType.UnknownFraming)

        'WindowHeight不为0时调整底高度（底高度即窗台高）
        Dim h As Double = RevitVersionClass.GetElemParameter(hostEle, "底部偏移").AsDouble()
        If param.WindowHeight <> 0 Then
            h = param.WindowHeight / 304.8 + h
        End If
        '添加底高度到revit中
        RevitVersionClass.GetElemParameter(resFI, "底高度").Set(h)

        '设置对应的分类类型
        If param.HasClassifyType Then
            SetCptTypeProperty(param.Doc, param.Symbol, param.ClassifyType)
            SetCptTypeProperty(param.Doc, resFI, param.ClassifyType)
        Else
            Dim typeManager = m_Mgr.GetTypeManager("门窗洞")
            Dim classifyType = "门"
            typeManager.IsMappingType(param.Symbol.Name, classifyType)
            SetCptTypeProperty(param.Doc, param.Symbol, classifyType)
            SetCptTypeProperty(param.Doc, resFI, classifyType)
        End If
        Return resFI
    End Function

    ''' <summary>
    ''' 绘制砌体墙
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DrawBrickWall(ByVal param As DrawParamWall) As Wall
        ' Builds a wall type from param.Width via TextUtil.CreateWallName and NewWallType, then
        ' creates a wall on the bottom level with the level-to-level height, zero offset and the
        ' flip and structural flags both True; the height uses both levels, so TopLevel must be
        ' set. Classification defaults to 砌体内墙, refined by the 砌体墙 mapping of m_Mgr against the
        ' generated type name rather than param.Name.
        Dim doc = param.Doc
        Dim typename = TextUtil.CreateWallName(param.Name, param.Width)
        Dim wallTypeID As WallType = CreateDetailElement.NewWallType(doc, typename, param.Width / 304.8, False)
        If wallTypeID Is Nothing Then Return Nothing
        '墙体高度
        Dim WallHeigh As Double = param.TopLevel.Elevation - param.BottomLevel.Elevation
        Dim res As Wall = Wall.Create(doc, param.Location, wallTypeID.Id, param.BottomLevel.Id, WallHeigh, 0, True, True)
        If res Is Nothing Then Return Nothing

        ' 启用分析模型
        SetAnalyticalModel(doc, res)

        If param.HasClassifyType Then
            SetCptTypeProperty(doc, wallTypeID, param.ClassifyType)
            SetCptTypeProperty(doc, res, param.ClassifyType)
        Else
            ' 设置墙体的构件类型
            Dim typeManager = m_Mgr.GetTypeManager("砌体墙")
            Dim classifyType = "砌体内墙"
            typeManager.IsMappingType(typename, classifyType)
            SetCptTypeProperty(doc, wallTypeID, classifyType)
            SetCptTypeProperty(doc, res, classifyType)
        End If
        ' Both the wall type and the wall get the 墙体材质 value 砌体墙-普通砖.
        RevitDBOClass.SetPropertyValue(wallTypeID, "墙体材质", "砌体墙-普通砖", doc)
        RevitDBOClass.SetPropertyValue(res, "墙体材质", "砌体墙-普通砖", doc)
        ' Joins are switched off at both ends, index 0 for the start and 1 for the end, so Revit
        ' does not extend or trim this wall to meet its neighbours; each end is checked first
        ' because only an end that still allows joins is changed.
        If WallUtils.IsWallJoinAllowedAtEnd(res, 0) Then
            WallUtils.DisallowWallJoinAtEnd(res, 0)
        End If
        If WallUtils.IsWallJoinAllowedAtEnd(res, 1) Then
            WallUtils.DisallowWallJoinAtEnd(res, 1)
        End If

        '顶底高度都为0时按照定位依据的标高设置，否则调整偏移
        If param.TopLevleHeight = 0 AndAlso param.BottomLevelHeight = 0 Then
            Return res
        End If

        ' Offsets here are in metres: BottomLevelHeight 0.3 over a level at elevation 0 gives 300
        ' mm, that is 0.9843 ft, written to 底部偏移.
        Dim Bottomoffset As Double = param.BottomLevelHeight * 1000 / 304.8 - param.BottomLevel.Elevation
        '添加底部偏移到revit中
        RevitVersionClass.GetElemParameter(res, "底部偏移").Set(Bottomoffset)

        '顶部偏移
        Dim diff As Double

        ' With a top level the wall is constrained to it and the top offset is the requested top
        ' height minus that level's elevation: TopLevleHeight 3.2 over a level at 3000 mm gives
        ' 10.4987 - 9.8425 = 0.6562 ft.
        If param.TopLevel IsNot Nothing Then
            '设置墙顶到标高
            RevitVersionClass.GetElemParameter(res, "顶部约束").Set(param.TopLevel.Id)
            'TopLevel不为空时，顶部偏移值根据arg.TopLevleHeight值和arg.TopLevle.Elevation的差值
            diff = param.TopLevleHeight * 1000 / 304.8 - param.TopLevel.Elevation
        Else
            '墙顶无标高约束时,顶部偏移根据底部偏移与顶底高差计算
            Dim DiffBC As Double = (param.TopLevleHeight - param.BottomLevelHeight) * 1000 / 304.8
            diff = param.BottomLevelHeight * 1000 / 304.8 - param.BottomLevel.Elevation - DiffBC
        End If
        '添加顶部偏移到revit中
        RevitVersionClass.GetElemParameter(res, "顶部偏移").Set(diff)
        ' Only the two offsets and the top constraint change after creation; the wall keeps its
        ' original location curve and type.
        Return res
    End Function

    ''' <summary>
    ''' 绘制核心筒结构墙
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DrawCoreWall(ByVal param As DrawParamWall) As Wall
        ' Concrete core wall counterpart of DrawBrickWall: the same type creation, wall creation
        ' and metre-based offsets, but classified through the 砼墙 mapping with 砼内墙 as the starting
        ' value, and wall joins are left as Revit creates them.
        Dim doc = param.Doc
        Dim typename = TextUtil.CreateWallName(param.Name, param.Width)
        Dim wallTypeID As WallType = CreateDetailElement.NewWallType(doc, typename, param.Width / 304.8, False)
        If wallTypeID Is Nothing Then Return Nothing
        '墙体高度
        Dim WallHeigh As Double = param.TopLevel.Elevation - param.BottomLevel.Elevation
        Dim res As Wall = Wall.Create(doc, param.Location, wallTypeID.Id, param.BottomLevel.Id, WallHeigh, 0, True, True)
        If res Is Nothing Then Return Nothing

        ' 启用分析模型
        SetAnalyticalModel(doc, res)

        ' 设置墙体的构件类型
        '混凝土墙类型
        If param.HasClassifyType Then
            SetCptTypeProperty(doc, wallTypeID, param.ClassifyType)
            SetCptTypeProperty(doc, res, param.ClassifyType)
        Else
            Dim typeManager = m_Mgr.GetTypeManager("砼墙")
            Dim classifyType = "砼内墙"
            typeManager.IsMappingType(typename, classifyType)
            SetCptTypeProperty(doc, wallTypeID, classifyType)
            SetCptTypeProperty(doc, res, classifyType)
        End If
        RevitDBOClass.SetPropertyValue(wallTypeID, "墙体材质", "砌体墙-普通砖", doc)
        RevitDBOClass.SetPropertyValue(res, "墙体材质", "砌体墙-普通砖", doc)

        '顶底高度都为0时按照定位依据的标高设置，否则调整偏移
        If param.TopLevleHeight = 0 AndAlso param.BottomLevelHeight = 0 Then
            Return res
        End If

        Dim Bottomoffset As Double = param.BottomLevelHeight * 1000 / 304.8 - param.BottomLevel.Elevation
        '添加底部偏移到revit中
        RevitVersionClass.GetElemParameter(res, "底部偏移").Set(Bottomoffset)

        '顶部偏移
        Dim diff As Double

        If param.TopLevel IsNot Nothing Then
            '设置墙顶到标高
            RevitVersionClass.GetElemParameter(res, "顶部约束").Set(param.TopLevel.Id)
            'TopLevel不为空时，顶部偏移值根据arg.TopLevleHeight值和arg.TopLevle.Elevation的差值
            diff = param.TopLevleHeight * 1000 / 304.8 - param.TopLevel.Elevation
        Else
            '墙顶无标高约束时,顶部偏移根据顶底高差计算
            Dim DiffBC As Double = (param.TopLevleHeight - param.BottomLevelHeight) * 1000 / 304.8
            diff = param.TopLevleHeight * 1000 / 304.8 - param.BottomLevel.Elevation - DiffBC
        End If
        '添加顶部偏移到revit中
        RevitVersionClass.GetElemParameter(res, "顶部偏移").Set(diff)

        Return res
    End Function

    ''' <summary>
    ''' 设置分类类型属性
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="ele"></param>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Private Shared Sub SetCptTypeProperty(ByVal doc As Document, ByVal ele As Element, ByVal type As String)
        ' Gives ele the property entity for a classification. If the element already reports that
        ' same 构件类型, nothing is written; if it reports a different non-blank one, ClearProperty
        ' runs before the new entity is added; a blank or missing value goes straight to
        ' AddProperty. The classification string itself is handed to GetEntity to pick the entity.
        Dim curType As String = RevitDBOClass.GetPropertyValue(ele, "构件类型", doc)
        If Not String.IsNullOrWhiteSpace(curType) Then
            If curType = type Then
                Return
            Else
                RevitDBOClass.ClearProperty(ele)
            End If
        End If
        '添加属性
        RevitDBOClass.AddProperty(ele, RevitDBOClass.GetEntity(type, doc, Nothing, ""))
    End Sub

    ''' <summary>
    ''' 绘制板筋
    ''' </summary>
    ''' <param name="param"></param>
    ''' <param name="Id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DrawFloorRebar(ByVal param As DrawParamBoardRebar, Optional ByRef Id As ElementId = Nothing) As Curve
        ' Draws one slab rebar as a face-based family instance on the top face of the first slab
        ' in param.BoardElemIdList, returns the placed line and passes the new element's id out
        ' through Id. The line is built from leftXYZ to rightXYZ, reshaped for negative or
        ' cross-slab bars, given a type by GetBJSymbol, projected onto the slab face, placed, set
        ' up by SetRebarParam and tagged. Every exception is swallowed and Nothing returned.
        Try
            If param.BoardElemIdList.Count = 0 Then Return Nothing
            Dim newCurve As Curve = CreateDetailElement.CreateLine(param.leftXYZ, param.rightXYZ)
            Dim Line1 As Curve = Nothing
            ' BeamIdOrWallId is compared with Nothing, its type's default value, so a default
            ' value means no support was picked. With a support, both layout ranges must be
            ' nonzero and at least one cantilever side must be nonzero, or nothing is drawn.
            If param.TypeName = "BFJ" OrElse param.TypeName = "KBMJ" Then
                'KBMJ时，跟造型操作一样的布置范围
                If param.BeamIdOrWallId <> Nothing Then
                    If param.BzfwLen1 = 0 OrElse param.BzfwLen2 = 0 Then
                        Return Nothing
                    End If
                    If param.LeftSize = 0 AndAlso param.RigthSize = 0 Then
                        Return Nothing
                    End If
                End If
            End If
            ' Only the first id in BoardElemIdList provides the face the bar is placed on; the
            ' other ids are used only as slabs bounding a cross-slab bar.
            Dim FaceEle As Element = param.Doc.GetElement(New ElementId(param.BoardElemIdList(0)))    '获取第一个板
            If FaceEle Is Nothing Then Return Nothing
            ' GetTopFloorPlanarFce picks the largest upward-facing planar face; a Nothing result
            ' is checked only after the line has been built.
            Dim planarFace As PlanarFace = GetTopFloorPlanarFce(param.Doc.Application, FaceEle)  '获取板的顶面
            '创建曲线
            If param.TypeName = "BFJ" Then
                ' With a support, GetCurveOnBeam replaces the picked line by a short segment
                ' across the support, one support width long and centred where the picked line
                ' meets it.
                If param.BeamIdOrWallId <> Nothing Then   '梁
                    Dim beamEle As Element = param.Doc.GetElement(New ElementId(param.BeamIdOrWallId))
                    If beamEle Is Nothing Then Return Nothing
                    GetCurveOnBeam(param.Doc, newCurve, beamEle, Line1)
                Else
                    ' Without a support the picked line goes through GeometryOperation.ExtendCurve
                    ' by side: for a 10 ft line, 左 calls it with 9.9672 on mode 1 and then -9.9672
                    ' on mode 0, 右 with 9.9672 on mode 1 only, and any other direction with
                    ' -4.9836 on mode 2.
                    Dim Line2 As Curve = Nothing
                    If param.Direction = "左" Then
                        Line2 = GeometryOperation.ExtendCurve(newCurve, newCurve.Length - 0.0328, 1)
                        Line2 = GeometryOperation.ExtendCurve(Line2, -(newCurve.Length - 0.0328), 0)
                    ElseIf param.Direction = "右" Then
                        Line2 = GeometryOperation.ExtendCurve(newCurve, newCurve.Length - 0.0328, 1)
                    Else
                        Line2 = GeometryOperation.ExtendCurve(newCurve, -(newCurve.Length - 0.0328) / 2, 2)
                    End If
                    Line1 = Line2
                End If
            Else
                Line1 = newCurve
            End If
            '创建族类型
            Dim bjSymbol As FamilySymbol = GetBJSymbol(param)
            ' The type is found or created before the line is finished, because GetZZLine and
            ' GetBoardLine take it as an argument.
            Dim newLine As Line = Nothing
            ' Cross-slab bars with a support are stretched: the PressZz layout intersects the line
            ' with the supports in BeamIdAndWallList on the first slab's face, any other layout
            ' with the edges of every listed slab, and in both cases the longest span between
            ' intersection points becomes the bar line.
            If param.TypeName = "KBMJ" AndAlso (Not param.BeamIdOrWallId = Nothing) Then
                Dim zzList As New List(Of Element)
                For Each eleId As Integer In param.BoardElemIdList
                    zzList.Add(param.Doc.GetElement(New ElementId(eleId)))
                Next
                If param.Layout = "PressZz" Then
                    '跨板筋的支座必定与造型操作中用到的支座一样
                    newLine = GetZZLine(param.Doc, Line1, bjSymbol, param.BeamIdAndWallList, zzList(0))
                Else
                    newLine = GetBoardLine(param.Doc, Line1, bjSymbol, zzList)
                End If
            Else
                newLine = Line1
            End If

            ' A Nothing bar line, for example when GetBoardLine found only coincident points, or a
            ' slab without an upward face ends the call with Nothing before anything is placed.
            If newLine Is Nothing OrElse planarFace Is Nothing Then Return Nothing
            '将所选绘制线投影到板的顶面
            newLine = CurveProjectFace(newLine, planarFace)
            ' Bars other than negative bars are reordered by newGetReversedCurve so they start at
            ' the lower Y, or at the lower X when Y is level; negative bars keep the direction
            ' they were built with.
            If param.TypeName <> "BFJ" Then
                newLine = newGetReversedCurve(newLine)
            End If
            '创建钢筋族
            Dim newBJ As FamilyInstance = param.Doc.Create.NewFamilyInstance(planarFace, newLine, bjSymbol)
            ' existZZ tells SetRebarParam whether the support widths apply or 0 is written
            ' instead.
            If param.BeamIdOrWallId <> Nothing Then
                SetRebarParam(newBJ, param, True)
            Else
                SetRebarParam(newBJ, param, False)
            End If

            '设置类型属性
            If newBJ IsNot Nothing Then
                ' The tagging repeats the code-to-name table of NewBoardRebarType for the
                ' instance: a differing 构件类型 is cleared, the entity is attached, and 板类型 = 现浇板 and
                ' the rebar name are written. For BFJ any TCType other than 单挑 is recorded as
                ' 双挑板负筋.
                Dim boardTypeName As String = ""
                Dim boardRebarName As String = ""
                Dim tctypeNumber = 0   '默认为单挑
                Dim bmjent As Entity = Nothing
                Select Case param.TypeName
                    Case "BMJ"
                        boardTypeName = "BMJ"
                        boardRebarName = "板面筋"
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板面筋.ToString, param.Doc)
                    Case "BDJ"
                        boardTypeName = "BDJ"
                        boardRebarName = "板底筋"
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板底筋.ToString, param.Doc)
                    Case "BWDJ"
                        '20220719,新增 
                        boardTypeName = "BWDJ"
                        boardRebarName = "板温度筋"
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板温度筋.ToString, param.Doc)
                    Case "BFJ"
                        boardTypeName = "BFJ"
                        '20220704
                        If param.TCType = "单挑" Then
                            boardRebarName = "单挑板负筋"
                        Else
                            boardRebarName = "双挑板负筋"
                        End If
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板负筋.ToString, param.Doc)
                    Case "KBMJ"
                        boardTypeName = "KBMJ"
                        boardRebarName = "跨板面筋"
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.跨板面筋.ToString, param.Doc)
                End Select
                SetCptTypeProperty(newBJ, boardRebarName, param.Doc)
                RevitDBOClass.AddProperty(newBJ, bmjent)
                RevitDBOClass.SetPropertyValue(newBJ, EntityPropertyNameEnum.板类型, "现浇板", param.Doc)
                RevitDBOClass.SetPropertyValue(newBJ, EntityPropertyNameEnum.构件类型, boardRebarName, param.Doc)
            End If
            ' Id is written only on success, so after a Nothing result it still holds whatever the
            ' caller passed in.
            Id = newBJ.Id
            Return newLine
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Raft version of DrawFloorRebar with two changes in flow: the PressOther layout is handled as
    ''' if no support had been picked, and before placing the bar, one existing structural framing
    ''' instance in the active view whose location curve, projected onto the same face, is parallel
    ''' and equal to the new line and lies on it is deleted, so redrawing the same bar replaces it.
    ''' The type comes from GetRaftBJSymbol and tags say 筏板基础.
    ''' </summary>
    Public Shared Function DrawRaftRebar(ByVal param As DrawParamBoardRebar, Optional ByRef Id As ElementId = Nothing) As Curve
        Try
            If param.BoardElemIdList.Count = 0 Then Return Nothing
            Dim newCurve As Curve = CreateDetailElement.CreateLine(param.leftXYZ, param.rightXYZ)
            Dim Line1 As Curve = Nothing
            If param.TypeName = "BFJ" OrElse param.TypeName = "KBMJ" Then
                'KBMJ时，跟造型操作一样的布置范围
                If param.BeamIdOrWallId <> Nothing AndAlso param.Layout <> "PressOther" Then
                    If param.BzfwLen1 = 0 OrElse param.BzfwLen2 = 0 Then
                        Return Nothing
                    End If
                    If param.LeftSize = 0 AndAlso param.RigthSize = 0 Then
                        Return Nothing
                    End If
                End If
            End If
            Dim FaceEle As Element = param.Doc.GetElement(New ElementId(param.BoardElemIdList(0)))    '获取第一个板
            If FaceEle Is Nothing Then Return Nothing
            Dim planarFace As PlanarFace = GetTopFloorPlanarFce(param.Doc.Application, FaceEle)  '获取板的顶面
            '创建曲线
            If param.TypeName = "BFJ" Then
                If param.BeamIdOrWallId <> Nothing AndAlso param.Layout <> "PressOther" Then   '梁
                    Dim beamEle As Element = param.Doc.GetElement(New ElementId(param.BeamIdOrWallId))
                    If beamEle Is Nothing Then Return Nothing
                    GetCurveOnBeam(param.Doc, newCurve, beamEle, Line1)
                Else
                    Dim Line2 As Curve = Nothing
                    If param.Direction = "左" Then
                        Line2 = GeometryOperation.ExtendCurve(newCurve, newCurve.Length - 0.0328, 1)
                        Line2 = GeometryOperation.ExtendCurve(Line2, -(newCurve.Length - 0.0328), 0)
                    ElseIf param.Direction = "右" Then
                        Line2 = GeometryOperation.ExtendCurve(newCurve, newCurve.Length - 0.0328, 1)
                    Else
                        Line2 = GeometryOperation.ExtendCurve(newCurve, -(newCurve.Length - 0.0328) / 2, 2)
                    End If
                    Line1 = Line2
                End If
            Else
                Line1 = newCurve
            End If

            '创建族类型
            Dim bjSymbol As FamilySymbol = GetRaftBJSymbol(param)
            Dim newLine As Line = Nothing

            If param.TypeName = "KBMJ" AndAlso (Not param.BeamIdOrWallId = Nothing) AndAlso param.Layout <> "PressOther" Then
                Dim zzList As New List(Of Element)
                For Each eleId As Integer In param.BoardElemIdList
                    zzList.Add(param.Doc.GetElement(New ElementId(eleId)))
                Next
                If param.Layout = "PressZz" Then
                    '跨板筋的支座必定与造型操作中用到的支座一样
                    newLine = GetZZLine(param.Doc, Line1, bjSymbol, param.BeamIdAndWallList, zzList(0))
                Else
                    newLine = GetBoardLine(param.Doc, Line1, bjSymbol, zzList)
                End If
            Else
                newLine = Line1
            End If

            If newLine Is Nothing OrElse planarFace Is Nothing Then Return Nothing
            '将所选绘制线投影到板的顶面
            newLine = CurveProjectFace(newLine, planarFace)

            If param.TypeName <> "BFJ" Then
                newLine = newGetReversedCurve(newLine)
            End If

            '判断第二个相同线段是否重叠
            Dim FamilyInstanceFilter As New FilteredElementCollector(param.Doc, param.Doc.ActiveView.Id)
            ' Candidates are FamilyInstance elements of the structural framing category collected
            ' for the active view only, so elements outside that view are never compared or
            ' deleted.
            FamilyInstanceFilter.OfCategory(BuiltInCategory.OST_StructuralFraming).OfClass(GetType(FamilyInstance))
            Dim Frames As List(Of Element) = FamilyInstanceFilter.ToElements
            Dim StPt = newLine.GetEndPoint(0)
            Dim EdPt = newLine.GetEndPoint(1)
            Dim PLocation As XYZ = GeometryGraphy.GetCenterPtForCurve(newLine)

            For Each Frame In Frames
                If Not Frame.IsValidObject Then

                Else
                    Dim framelocationcurve As Curve = GeometryGraphy.GetLocationCurve(Frame)
                    framelocationcurve = CurveProjectFace(framelocationcurve, planarFace)
                    ' Only the first element that is parallel and equal to the new line and lies
                    ' on it is deleted; the loop stops there, so a second such element stays.
                    If GeometryCalculation.IsParallelAndEqualLine(newLine, framelocationcurve) Then
                        If GeometryCalculation.CurveOnCurve(framelocationcurve, newLine, True) Then
                            param.Doc.Delete(Frame.Id)
                            Exit For
                        End If
                    End If
                End If
            Next
            '创建钢筋族

            Dim newBJ As FamilyInstance = param.Doc.Create.NewFamilyInstance(planarFace, newLine, bjSymbol)
            If param.BeamIdOrWallId <> Nothing AndAlso param.Layout <> "PressOther" Then
                SetRebarParam(newBJ, param, True)
            Else
                SetRebarParam(newBJ, param, False)
            End If


            If newBJ IsNot Nothing Then

                '设置类型属性

                Dim boardTypeName As String = ""
                Dim boardRebarName As String = ""
                Dim tctypeNumber = 0   '默认为单挑
                Dim bmjent As Entity = Nothing
                Select Case param.TypeName
                    Case "BMJ"
                        boardTypeName = "BMJ"
                        boardRebarName = "筏板面筋"
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板面筋.ToString, param.Doc)
                    Case "BDJ"
                        boardTypeName = "BDJ"
                        boardRebarName = "筏板底筋"
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板底筋.ToString, param.Doc)
                    Case "ZJCJ"
                        '20220714,新增
                        boardTypeName = "ZJCJ"
                        boardRebarName = "中间层筋"
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.中间层筋.ToString, param.Doc)
                    Case "BFJ"
                        boardTypeName = "BFJ"
                        '20220705，新增
                        If param.TCType = "单挑" Then
                            boardRebarName = "单挑筏板负筋"
                        Else
                            boardRebarName = "双挑筏板负筋"
                        End If
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板负筋.ToString, param.Doc)
                    Case "KBMJ"
                        '20220704
                        boardTypeName = "KBMJ"
                        boardRebarName = "跨板受力筋"
                        bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.跨板面筋.ToString, param.Doc)
                End Select
                ' Tagging mirrors DrawFloorRebar with the raft names, ZJCJ in place of BWDJ and
                ' 板类型 = 筏板基础.
                SetCptTypeProperty(newBJ, boardRebarName, param.Doc)
                RevitDBOClass.AddProperty(newBJ, bmjent)
                RevitDBOClass.SetPropertyValue(newBJ, EntityPropertyNameEnum.板类型, "筏板基础", param.Doc)
                RevitDBOClass.SetPropertyValue(newBJ, EntityPropertyNameEnum.构件类型, boardRebarName, param.Doc)
            End If
            Id = newBJ.Id
            Return newLine
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the upward-facing planar face of largest area from ele's geometry, or Nothing.
    ''' ComputeReferences is on so the face carries a Reference, which the face-based placement in
    ''' DrawFloorRebar and DrawRaftRebar needs. Faces are first gathered from solids directly in the
    ''' geometry; only when no planar face at all was seen there are the solids inside each
    ''' GeometryInstance searched, after transforming them into model coordinates.
    ''' </summary>
    Private Shared Function GetTopFloorPlanarFce(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal ele As Element) As PlanarFace
        Dim opt As Options = app.Create.NewGeometryOptions
        opt.ComputeReferences = True
        Dim planarFaceList As New List(Of PlanarFace)
        Dim ge As GeometryElement = ele.Geometry(opt)
        If ge Is Nothing Then Return Nothing
        '如果是普通的族,Solid立体
        If ge IsNot Nothing And ge.Count() > 0 Then
            Dim find As Boolean = False
            For Each g As GeometryObject In ge
                If TypeOf g Is Solid Then
                    Dim solid As Solid = g
                    Dim faces As FaceArrayIterator = solid.Faces.ForwardIterator
                    While faces.MoveNext()
                        Dim pface As PlanarFace = TryCast(faces.Current, PlanarFace)
                        If pface Is Nothing Then
                            Continue While
                        End If
                        ' find is set by any planar face, even one facing down or sideways, so a
                        ' slab whose direct solids hold only such faces skips the instance search
                        ' and returns Nothing.
                        find = True
                        ' A face counts as upward when its unit normal has Z above 0.1, which
                        ' admits sloped faces as well as flat tops.
                        If pface.FaceNormal.Z > 0.1 Then
                            planarFaceList.Add(pface)

                        End If
                    End While
                End If
            Next
            '实体方式找不到时，从族实例几何中查找
            If Not find Then
                For Each g As GeometryObject In ge
                    If TypeOf g Is GeometryInstance Then
                        Dim inst As GeometryInstance = g
                        Dim iditionGeometry As GeometryElement = inst.Symbol.Geometry(opt)
                        If iditionGeometry Is Nothing Then
                            Continue For
                        End If
                        '模型变换
                        iditionGeometry = iditionGeometry.GetTransformed(inst.Transform)
                        For Each o As GeometryObject In iditionGeometry
                            If TypeOf o Is Solid Then
                                Dim solid As Solid = o
                                Dim faces As FaceArrayIterator = solid.Faces.ForwardIterator
                                While faces.MoveNext()
                                    Dim pface As PlanarFace = TryCast(faces.Current, PlanarFace)
                                    If pface Is Nothing Then
                                        Continue While
                                    End If
                                    '获取最上的面
                                    If pface.FaceNormal.Z > 0.1 Then
                                        planarFaceList.Add(pface)
                                    End If
                                End While
                            End If
                        Next
                    End If
                Next
            End If
        End If

        If planarFaceList.Count = 1 Then  '只有一个
            Return planarFaceList(0)
        ElseIf planarFaceList.Count > 1 Then  '获取面积最大的
            Dim MaxArea As PlanarFace = planarFaceList(0)
            For Each pf As PlanarFace In planarFaceList
                If pf.Area > MaxArea.Area Then
                    MaxArea = pf
                End If
            Next
            Return MaxArea
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds a slab rebar type named param.Name &amp; "-" &amp; param.BoardRebarBz among the
    ''' element types of the five slab rebar categories tagged 板类型 = 现浇板, and creates one with
    ''' NewBoardRebarType when none matches. A found type is re-tagged with its entity, 板类型 and
    ''' 构件类型, as DrawFloorRebar tags instances. A Nothing BoardRebarBz never matches, so it always
    ''' leads to creation.
    ''' </summary>
    Public Shared Function GetBJSymbol(ByVal param As DrawParamBoardRebar) As FamilySymbol
        Dim BLSymbolDic As New Dictionary(Of String, List(Of Element))
        Dim bmjlist As New List(Of Element)
        Dim bdjlist As New List(Of Element)
        Dim bfjlist As New List(Of Element)
        Dim kbmjlist As New List(Of Element)
        Dim bwdjlist As New List(Of Element)
        ' Each key is handed to GetRevitElementClass.GetElementType, and GetBJSymbolList fills the
        ' mapped list in place; the Select below reads the same list objects through their own
        ' variables.
        BLSymbolDic.Add("板面筋", bmjlist)
        BLSymbolDic.Add("板底筋", bdjlist)
        BLSymbolDic.Add("板负筋", bfjlist)
        BLSymbolDic.Add("板温度筋", bwdjlist)
        BLSymbolDic.Add("跨板面筋", kbmjlist)
        GetBJSymbolList(param.Doc, BLSymbolDic)
        Dim res As FamilySymbol = Nothing
        Select Case param.TypeName
            Case "BFJ"
                ' Negative bars must also match the cantilever kind: the symbol's 族名称 text has to
                ' contain param.TCType, so a 单挑 type of the same name is not reused for a 双挑
                ' request. A symbol whose 族名称 has no value is passed over.
                For Each sym As Element In bfjlist
                    If param.BoardRebarBz Is Nothing Then
                        Continue For
                    ElseIf param.Name & "-" & param.BoardRebarBz <> sym.Name Then
                        Continue For
                    Else
                        Dim tempstr As String = sym.LookupParameter("族名称").AsString
                        If tempstr Is Nothing Then
                            Continue For
                        End If
                        If tempstr.Contains(param.TCType) Then
                            res = sym
                            Exit For
                        End If
                    End If
                Next
            Case "BDJ"
                For Each sym As Element In bdjlist
                    If param.BoardRebarBz Is Nothing Then
                        Continue For
                    ElseIf param.Name & "-" & param.BoardRebarBz <> sym.Name Then
                        Continue For
                    Else
                        res = sym
                        Exit For
                    End If
                Next
            Case "BMJ"
                For Each sym As Element In bmjlist
                    If param.BoardRebarBz Is Nothing Then
                        Continue For
                    ElseIf param.Name & "-" & param.BoardRebarBz <> sym.Name Then
                        Continue For
                    Else
                        res = sym
                        Exit For
                    End If
                Next
            Case "KBMJ"
                For Each sym As Element In kbmjlist
                    If param.BoardRebarBz Is Nothing Then
                        Continue For
                    ElseIf param.Name & "-" & param.BoardRebarBz <> sym.Name Then
                        Continue For
                    Else
                        res = sym
                        Exit For
                    End If
                Next
            Case "BWDJ"
                '20220719，新增
                For Each sym As Element In bwdjlist
                    If param.BoardRebarBz Is Nothing Then
                        Continue For
                    ElseIf param.Name & "-" & param.BoardRebarBz <> sym.Name Then
                        Continue For
                    Else
                        res = sym
                        Exit For
                    End If
                Next
        End Select
        ' tctype stays Nothing for codes other than BFJ, and NewBoardRebarType only tests it for
        ' BFJ.
        If res Is Nothing Then
            Dim tctype As String = Nothing   '默认为单挑
            If param.TypeName = "BFJ" Then
                tctype = param.TCType
            End If
            '默认创建
            res = NewBoardRebarType(param, param.TypeName, tctype)
        Else
            '设置属性
            Dim boardTypeName As String = ""
            Dim boardRebarName As String = ""
            Dim tctypeNumber = 0   '默认为单挑
            Dim bmjent As Entity = Nothing
            Select Case param.TypeName
                Case "BMJ"
                    boardTypeName = "BMJ"
                    boardRebarName = "板面筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板面筋.ToString, param.Doc)
                Case "BDJ"
                    boardTypeName = "BDJ"
                    boardRebarName = "板底筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板底筋.ToString, param.Doc)
                Case "BWDJ"
                    '20220719,新增 
                    boardTypeName = "BWDJ"
                    boardRebarName = "板温度筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板温度筋.ToString, param.Doc)
                Case "BFJ"
                    boardTypeName = "BFJ"
                    '20220704
                    If param.TCType = "单挑" Then
                        boardRebarName = "单挑板负筋"
                    Else
                        boardRebarName = "双挑板负筋"
                    End If
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板负筋.ToString, param.Doc)
                Case "KBMJ"
                    boardTypeName = "KBMJ"
                    boardRebarName = "跨板面筋"
                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.跨板面筋.ToString, param.Doc)
            End Select
            ' This is the three-argument overload, which only clears a differing 构件类型; AddProperty
            ' and the two SetPropertyValue calls that follow do the writing.
            SetCptTypeProperty(res, boardRebarName, param.Doc)
            RevitDBOClass.AddProperty(res, bmjent)
            RevitDBOClass.SetPropertyValue(res, EntityPropertyNameEnum.板类型, "现浇板", param.Doc)
            RevitDBOClass.SetPropertyValue(res, EntityPropertyNameEnum.构件类型, boardRebarName, param.Doc)
        End If

        Return res
    End Function

    ''' <summary>
    ''' Gets the raft rebar type for param. res is Nothing when tested, so the type comes from
    ''' NewRaftRebarType, with param.TCType passed on only for BFJ; existing raft types are not
    ''' searched for here.
    ''' </summary>
    Public Shared Function GetRaftBJSymbol(ByVal param As DrawParamBoardRebar) As FamilySymbol

        Dim res As FamilySymbol = Nothing

        If res Is Nothing Then

            ' 默认创建

            Dim tcType As String = Nothing   '默认为单挑

            If param.TypeName = "BFJ" Then

                tcType = param.TCType

            End If

            res = NewRaftRebarType(param, param.TypeName, tcType)

        Else

            '设置属性

            Dim boardTypeName As String = ""

            Dim boardRebarName As String = ""

            Dim tctypeNumber = 0   '默认为单挑

            Dim bmjent As Entity = Nothing

            Select Case param.TypeName

                Case "BMJ"

                    boardTypeName = "BMJ"

                    boardRebarName = "筏板面筋"

                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板面筋.ToString, param.Doc)

                Case "BDJ"

                    boardTypeName = "BDJ"

                    boardRebarName = "筏板底筋"

                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板底筋.ToString, param.Doc)

                Case "ZJCJ"

                    '20220714,新增

                    boardTypeName = "ZJCJ"

                    boardRebarName = "中间层筋"

                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.中间层筋.ToString, param.Doc)

                Case "BFJ"

                    boardTypeName = "BFJ"

                    '20220705

                    If param.TCType = "单挑" Then

                        boardRebarName = "单挑筏板负筋"

                    Else

                        boardRebarName = "双挑筏板负筋"

                    End If

                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.板负筋.ToString, param.Doc)

                Case "KBMJ"

                    '20220704

                    boardTypeName = "KBMJ"

                    boardRebarName = "跨板受力筋"

                    bmjent = RevitDBOClass.GetEntity(EntityClassNameEnum.跨板面筋.ToString, param.Doc)

            End Select

            SetCptTypeProperty(res, boardRebarName, param.Doc)

            RevitDBOClass.AddProperty(res, bmjent)

            RevitDBOClass.SetPropertyValue(res, EntityPropertyNameEnum.板类型, "筏板基础", param.Doc)

            RevitDBOClass.SetPropertyValue(res, EntityPropertyNameEnum.构件类型, boardRebarName, param.Doc)

        End If

        Return res

    End Function

    ''' <summary>
    ''' Clears ele's stored properties when its 构件类型 is non-blank and differs from type, and
    ''' otherwise leaves the element unchanged. Unlike the overload taking the document first, it
    ''' adds nothing, so each caller follows it with AddProperty and SetPropertyValue; the argument
    ''' order is what selects between the two overloads.
    ''' </summary>
    Private Shared Sub SetCptTypeProperty(ByVal ele As Element, ByVal type As String, ByVal doc As Document)
        Dim curType As String = RevitDBOClass.GetPropertyValue(ele, "构件类型", doc)
        If Not String.IsNullOrWhiteSpace(curType) Then
            If curType = type Then
                Return
            Else
                RevitDBOClass.ClearProperty(ele)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取板筋族对应的集合
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elemsDic">     包含了条件（钢筋的类别）的字典，用于返回每个类目的筋</param>
    ''' <remarks></remarks>
    Public Shared Sub GetBJSymbolList(ByVal doc As Document, ByRef elemsDic As Dictionary(Of String, List(Of Element)))

        ' Fills each list in elemsDic, in place, with the element types returned for its key whose
        ' 板类型 property is 现浇板. Nothing is cleared first, so calling it twice with the same lists
        ' adds the matches twice.
        For Each elemType As String In elemsDic.Keys
            Dim etypeElems As List(Of Element) = GetRevitElementClass.GetElementType(doc, elemType)    '筛选参数值
            For Each etpElem As Element In etypeElems
                Dim value As String = RevitDBOClass.GetPropertyValue(etpElem, "板类型", doc)
                If value = "现浇板" Then
                    elemsDic(elemType).Add(etpElem)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Raft twin of GetBJSymbolList that keeps only element types whose 板类型 is 筏板基础, with the same
    ''' in-place filling and no clearing.
    ''' </summary>
    Public Shared Sub GetRaftBJSymbolList(ByVal doc As Document, ByRef elemsDic As Dictionary(Of String, List(Of Element)))
        For Each elemType As String In elemsDic.Keys
            Dim etypeElems As List(Of Element) = GetRevitElementClass.GetElementType(doc, elemType)    '筛选参数值
            For Each etpElem As Element In etypeElems
                Dim value As String = RevitDBOClass.GetPropertyValue(etpElem, "板类型", doc)
                If value = "筏板基础" Then
                    elemsDic(elemType).Add(etpElem)
                End If
            Next
        Next
    End Sub

    '设置板筋的参数
    Public Shared Sub SetRebarParam(ByVal g As FamilyInstance, ByVal param As DrawParamBoardRebar, existZZ As Boolean)
        ' Writes placement parameters onto a placed slab or raft bar, choosing the set by the
        ' symbol's 族类型 text: single-cantilever, double-cantilever or cross-slab; any other text
        ' writes nothing. 标注起始位置 lives on g.Symbol, so setting it changes every instance of that
        ' type. Lengths go through SetValueString, which reads the number as text in the
        ' document's display units, and a layout range of 0 is replaced by 10.
        Dim nameclass As String = g.Symbol.LookupParameter("族类型").AsString
        If nameclass = "单挑板负筋" OrElse nameclass = "单挑筏板负筋" Then
            '参数赋值
            Select Case param.DtStar
                Case "支座中心线"
                    '（单挑类）标注起始位置 赋值  支座中心线 对应值为 1
                    g.Symbol.LookupParameter("标注起始位置").Set(1)
                Case "支座内边线"
                    '（单挑类）标注起始位置 赋值  支座内边线 对应值为 0
                    g.Symbol.LookupParameter("标注起始位置").Set(0)
                Case "支座外边线"
                    '（单挑类）标注起始位置 赋值  支座外边线 对应值为 2
                    g.Symbol.LookupParameter("标注起始位置").Set(2)
                Case "水平长度"
                    '（单挑类）标注起始位置 赋值  水平长度 对应值为 3
                    g.Symbol.LookupParameter("标注起始位置").Set(3)
            End Select

            If param.BzfwLen1 = 0 Then
                g.LookupParameter("布置范围L1").SetValueString(10)
            Else
                g.LookupParameter("布置范围L1").SetValueString(param.BzfwLen1)
            End If
            If param.BzfwLen2 = 0 Then
                g.LookupParameter("布置范围L2").SetValueString(10)
            Else
                g.LookupParameter("布置范围L2").SetValueString(param.BzfwLen2)
            End If

            ' For a single cantilever only the chosen side gets 单挑长度, and 右挑长 and 左挑长 mark that
            ' side with 1 and the other with 0; existZZ False writes a support width of 0. A
            ' Direction other than 右 or 左 sets no length, width or side flag.
            If param.Direction = "右" Then

                g.LookupParameter("单挑长度").SetValueString(param.RigthSize)
                If existZZ Then
                    If param.RzzWide <> 0 Then
                        g.LookupParameter("支座宽").SetValueString(param.RzzWide)
                    Else
                        '支座自动捕捉时，右边捕捉不到，按照左边处理
                        g.LookupParameter("支座宽").SetValueString(param.LzzWide)
                    End If
                Else
                    g.LookupParameter("支座宽").SetValueString(0)
                End If
                g.LookupParameter("右挑长").Set(1)
                g.LookupParameter("左挑长").Set(0)

            ElseIf param.Direction = "左" Then
                g.LookupParameter("单挑长度").SetValueString(param.LeftSize)

                If existZZ Then
                    If param.LzzWide <> 0 Then
                        g.LookupParameter("支座宽").SetValueString(param.LzzWide)
                    Else
                        '支座自动捕捉时，左边捕捉不到，按照右边处理
                        g.LookupParameter("支座宽").SetValueString(param.RzzWide)
                    End If
                Else
                    g.LookupParameter("支座宽").SetValueString(0)
                End If

                g.LookupParameter("右挑长").Set(0)
                g.LookupParameter("左挑长").Set(1)
            End If
        ElseIf nameclass = "双挑板负筋" OrElse nameclass = "双挑筏板负筋" Then
            ' For double cantilevers 标注起始位置 is a family-type parameter: of its first two allowed
            ' types, the first whose name occurs in param.StStar is selected, as NewRaftRebarType
            ' does for 实体位置. Both cantilever lengths are written, and the support width takes the
            ' right side first.
            Dim t_Family As Family = g.Symbol.Family
            For Each ParamId As Parameter In g.Symbol.Parameters
                If ParamId.Definition.Name = "标注起始位置" Then
                    Dim allTypeParamID = t_Family.GetFamilyTypeParameterValues(ParamId.Id)
                    Dim loctionlist As List(Of ElementId) = allTypeParamID.ToList
                    If param.StStar.Contains(param.Doc.GetElement(loctionlist(0)).Name) Then
                        ParamId.Set(loctionlist(0))
                        Exit For
                    End If
                    If param.StStar.Contains(param.Doc.GetElement(loctionlist(1)).Name) Then
                        ParamId.Set(loctionlist(1))
                        Exit For
                    End If
                End If
            Next

            If param.BzfwLen1 = 0 Then
                g.LookupParameter("布置范围L1").SetValueString(10)
            Else
                g.LookupParameter("布置范围L1").SetValueString(param.BzfwLen1)
            End If
            If param.BzfwLen2 = 0 Then
                g.LookupParameter("布置范围L2").SetValueString(10)
            Else
                g.LookupParameter("布置范围L2").SetValueString(param.BzfwLen2)
            End If

            g.LookupParameter("右/上挑长（mm）").SetValueString(param.RigthSize)
            g.LookupParameter("左/下挑长（mm）").SetValueString(param.LeftSize)
            If existZZ Then
                If param.RzzWide <> 0 Then
                    g.LookupParameter("支座宽").SetValueString(param.RzzWide)
                Else
                    '支座自动捕捉时，右边捕捉不到，按照左边处理
                    g.LookupParameter("支座宽").SetValueString(param.LzzWide)
                End If
            Else
                g.LookupParameter("支座宽").SetValueString(0)
            End If

        ElseIf nameclass = "跨板面筋" OrElse nameclass = "跨板受力筋" Then

            ' Cross-slab bars choose 标注起始位置 the same way from param.KbmjStar and write both
            ' lengths and both support widths exactly as given, zeros included, with no fallback
            ' between sides and no use of existZZ.
            Dim t_Family As Family = g.Symbol.Family
            For Each ParamId As Parameter In g.Symbol.Parameters
                If ParamId.Definition.Name = "标注起始位置" Then
                    Dim allTypeParamID = t_Family.GetFamilyTypeParameterValues(ParamId.Id)
                    Dim loctionlist As List(Of ElementId) = allTypeParamID.ToList
                    If param.KbmjStar.Contains(param.Doc.GetElement(loctionlist(0)).Name) Then
                        ParamId.Set(loctionlist(0))
                        Exit For
                    End If
                    If param.KbmjStar.Contains(param.Doc.GetElement(loctionlist(1)).Name) Then
                        ParamId.Set(loctionlist(1))
                        Exit For
                    End If
                End If
            Next

            If param.BzfwLen1 = 0 Then
                g.LookupParameter("布置范围L1").SetValueString(10)
            Else
                g.LookupParameter("布置范围L1").SetValueString(param.BzfwLen1)
            End If
            If param.BzfwLen2 = 0 Then
                g.LookupParameter("布置范围L2").SetValueString(10)
            Else
                g.LookupParameter("布置范围L2").SetValueString(param.BzfwLen2)
            End If

            g.LookupParameter("右（上）挑长（mm）").SetValueString(param.RigthSize)
            g.LookupParameter("左（下）挑长（mm）").SetValueString(param.LeftSize)

            g.LookupParameter("右（上）支座宽（mm）").SetValueString(param.RzzWide)
            g.LookupParameter("左（下）支座宽（mm）").SetValueString(param.LzzWide)

        End If

    End Sub

    ''' <summary>
    ''' 根据选择要画的的线，以及选择的构件，构件的范围线，构造返回新的线
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="newCurve"></param>
    ''' <param name="f"></param>
    ''' <param name="floorList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBoardLine(ByVal doc As Document, ByVal newCurve As Curve, ByVal f As FamilySymbol, ByVal floorList As List(Of Element)) As Curve
        ' Stretches newCurve to the slab edges: it is extended by 99999 in mode 2, projected onto
        ' each slab's top face and intersected with every edge of that face, and the longest
        ' segment between two intersection points more than Precision2 apart is returned. For
        ' points at x = 0, 5 and 12 along the line the result runs from 0 to 12. With no
        ' intersections the input curve is returned, and when all points coincide the result is
        ' Nothing.
        Dim XYZ1 As XYZ = Nothing
        Dim XYZ2 As XYZ = Nothing
        Dim ret As Line = Nothing
        '求出所选择的板
        Dim TopFaceBoard As Element = Nothing
        Dim MaxZ As Double = Double.MinValue
        For Each item As Element In floorList
            If item.BoundingBox(doc.ActiveView).Max.Z > MaxZ Then
                TopFaceBoard = item
                MaxZ = item.BoundingBox(doc.ActiveView).Max.Z
            End If
        Next
        Dim ptList As New List(Of XYZ)

        Dim templine As Line = GeometryOperation.ExtendCurve(newCurve, 99999, 2)
        For Each board As Element In floorList
            Dim planarFace As PlanarFace = GetTopFloorPlanarFce(doc.Application, board)
            Dim tline As Line = GeometryOperation.ExtendCurve(newCurve, 99999, 2)
            tline = CurveProjectFace(tline, planarFace)
            ' Edges come from every loop of the face, inner openings included, so an opening
            ' crossed by the line also adds points, though only the two farthest-apart points
            ' shape the result.
            For Each cloop As CurveLoop In planarFace.GetEdgesAsCurveLoops
                For Each ctempline As Curve In cloop
                    Dim interes1 As New IntersectionResultArray
                    ctempline.Intersect(tline, interes1)
                    If interes1 IsNot Nothing Then
                        For ind As Integer = 0 To interes1.Size - 1
                            Dim pt As XYZ = interes1(ind).XYZPoint
                            ptList.Add(pt)
                        Next
                    Else
                    End If
                Next
            Next
        Next

        Dim distance As Double = 0
        If ptList.Count < 1 Then
            ret = newCurve
        Else
            For i As Integer = 0 To ptList.Count - 1
                XYZ1 = ptList(i)
                For j As Integer = i + 1 To ptList.Count - 1
                    XYZ2 = ptList(j)
                    ' Pairs closer than Precision2 are skipped so a point found twice, such as a
                    ' corner shared by two edges, cannot form a near-zero line, which
                    ' Line.CreateBound would reject.
                    If XYZ1.DistanceTo(XYZ2) < RevitLibIxreVik.Module1.Precision2 Then
                        Continue For
                    Else
                        Dim templine2 As Line = Line.CreateBound(XYZ1, XYZ2)
                        If templine2.Length > distance Then
                            distance = templine2.Length
                            ret = templine2
                        End If
                    End If
                Next
            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' 根据选择要画的的线，以及选择的构件，构件的范围线，构造返回新的线
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="newCurve"></param>
    ''' <param name="f"></param>
    ''' <param name="zzList">支座信息</param>
    ''' <param name="board">所属板</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetZZLine(ByVal doc As Document, ByVal newCurve As Curve, ByVal f As FamilySymbol, ByVal zzList As List(Of Element), ByVal board As Element) As Curve
        ' Like GetBoardLine, but the extended line and each support's location curve are projected
        ' onto the top face of board and intersected with each other, so the bar runs between the
        ' two farthest support crossings. Extension here uses 100000 in mode 2 with a fourth
        ' argument of -9999.
        Dim XYZ1 As XYZ = Nothing
        Dim XYZ2 As XYZ = Nothing
        Dim ret As Line = Nothing
        '求出所选择的板
        Dim ptList As New List(Of XYZ)

        Dim templine As Line = GeometryOperation.ExtendCurve(newCurve, 100000, 2, -9999)

        Dim planarFace As PlanarFace = GetTopFloorPlanarFce(doc.Application, board)

        For Each zz As Element In zzList
            Dim tline As Line = GeometryOperation.ExtendCurve(newCurve, 100000, 2, -9999)
            tline = CurveProjectFace(tline, planarFace)
            Dim zzline As Curve = GeometryGraphy.GetLocationCurve(zz)
            zzline = CurveProjectFace(zzline, planarFace)
            Dim interes1 As New IntersectionResultArray
            zzline.Intersect(tline, interes1)
            If interes1 IsNot Nothing Then
                For ind As Integer = 0 To interes1.Size - 1
                    Dim pt As XYZ = interes1(ind).XYZPoint
                    ptList.Add(pt)
                Next
            Else
            End If
        Next

        Dim distance As Double = 0
        If ptList.Count < 1 Then
            ret = newCurve
        Else
            For i As Integer = 0 To ptList.Count - 1
                XYZ1 = ptList(i)
                For j As Integer = i + 1 To ptList.Count - 1
                    XYZ2 = ptList(j)
                    If XYZ1.DistanceTo(XYZ2) < RevitLibIxreVik.Module1.Precision2 Then
                        Continue For
                    Else
                        Dim templine2 As Line = Line.CreateBound(XYZ1, XYZ2)
                        If templine2.Length > distance Then
                            distance = templine2.Length
                            ret = templine2
                        End If
                    End If
                Next
            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Replaces the picked line by a segment across the support: the width comes from
    ''' GetBeamDimensionSize for a FamilyInstance or Wall.Width for a wall, the location curve is
    ''' flattened to Z = 0, and the picked curve, extended by 20 in mode 2, is intersected with it.
    ''' The first intersection is the centre; turning the support curve a quarter turn about it
    ''' gives the crossing direction, and the segment reaches half the width each way, so a 300 mm
    ''' beam gives 0.9843 ft. Without an intersection newCurve is the extended curve.
    ''' </summary>
    Public Shared Sub GetCurveOnBeam(ByVal doc As Document, ByVal curve As Curve, ByVal beam As Element, ByRef newCurve As Curve)

        '有梁的情况时
        Dim beamWidth As Double = 0
        Dim beamHeight As Double = 0
        If TypeOf beam Is FamilyInstance Then
            GeometryGraphy.GetBeamDimensionSize(doc, beam, beamWidth, beamHeight)
        ElseIf TypeOf beam Is Wall Then
            beamWidth = CType(beam, Wall).Width
            beamHeight = beam.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
        End If
        Dim BeamLocateLine As Curve = GeometryGraphy.GetLocationCurve(beam)
        '取起点和终点
        Dim stPt As XYZ = BeamLocateLine.GetEndPoint(0)
        Dim endPt As XYZ = BeamLocateLine.GetEndPoint(1)
        stPt = New XYZ(stPt.X, stPt.Y, 0)
        endPt = New XYZ(endPt.X, endPt.Y, 0)

        Dim InterPt As XYZ = Nothing
        Dim CandepartPt As XYZ = Nothing
        If TypeOf BeamLocateLine Is Line Then
            BeamLocateLine = Line.CreateBound(stPt, endPt)
        ElseIf TypeOf BeamLocateLine Is Arc Then
            Dim pt As XYZ = BeamLocateLine.Evaluate(0.5, True)
            pt = New XYZ(pt.X, pt.Y, 0)
            BeamLocateLine = Arc.Create(stPt, endPt, pt)
        End If

        curve = GeometryOperation.ExtendCurve(curve, 20, 2, 0)

        Dim resultArray As New IntersectionResultArray
        curve.Intersect(BeamLocateLine, resultArray)
        If resultArray IsNot Nothing Then
            For i As Integer = 0 To resultArray.Size - 1
                Dim xyz1 As XYZ = resultArray(i).XYZPoint
                CandepartPt = xyz1
                Exit For
            Next
        End If

        If CandepartPt Is Nothing Then

            newCurve = curve
        Else
            Dim unboundTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, Math.PI / 2, CandepartPt)
            Dim stXYZ As XYZ = Nothing
            Dim etXYZ As XYZ = Nothing
            Dim unboundTempline As Curve = BeamLocateLine.CreateTransformed(unboundTransform)

            stPt = CandepartPt + (unboundTempline.GetEndPoint(0) - CandepartPt).Normalize * beamWidth / 2
            endPt = CandepartPt + (unboundTempline.GetEndPoint(1) - CandepartPt).Normalize * beamWidth / 2
            newCurve = Line.CreateBound(stPt, endPt)
            '======================获取的曲线按照从左到右排序==========================
            newCurve = GetReversedCurve(newCurve)
        End If
    End Sub
    ''' <summary>
    ''' Keeps or reverses a curve by its flattened direction, measured counter-clockwise from +X by
    ''' GeometryCalculation.GetAngleCounterClockWise and rounded to 7 decimals: angles above π/4 up
    ''' to 5π/4 reverse it and every other angle keeps it, so an angle of π/2 reverses and 0 keeps.
    ''' </summary>
    Public Shared Function GetFBJLeftCurve(ByVal curve As Curve) As Curve
        Dim Xposy As New XYZ(1, 0, 0)
        Dim stPt As XYZ = curve.GetEndPoint(0)
        Dim edPt As XYZ = curve.GetEndPoint(1)
        stPt = New XYZ(stPt.X, stPt.Y, 0)
        edPt = New XYZ(edPt.X, edPt.Y, 0)
        Dim ln As XYZ = edPt - stPt
        Dim ang = Math.Round(GeometryCalculation.GetAngleCounterClockWise(Xposy, ln), 7)

        Dim left As Integer = 0
        If ang >= 0 AndAlso ang <= Math.Round(Math.PI / 4, 7) Then
            '东 不翻转
            '返回钢筋起始端
            Return curve

        ElseIf (ang > Math.Round(Math.PI / 4, 7) AndAlso ang <= Math.Round(5 * Math.PI / 4, 7)) Then

            '北 翻转 
            Return curve.CreateReversed

        Else
            '其余 不翻转
            '返回钢筋起始端
            Return curve
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the curve as a Line starting at the point GetLocationLeftAndRight puts first, so an
    ''' arc comes back as the straight chord between its ends. For (5, 2) to (1, 2) the Y values
    ''' match, so the result runs from (1, 2) to (5, 2).
    ''' </summary>
    Public Shared Function newGetReversedCurve(ByVal curve As Curve) As Curve

        '取起点和终点
        Dim stPt As XYZ = curve.GetEndPoint(0)
        Dim edPt As XYZ = curve.GetEndPoint(1)

        GetLocationLeftAndRight(stPt, edPt, stPt, edPt)
        curve = Line.CreateBound(stPt, edPt)
        Return curve
    End Function
    ''' <summary>
    ''' Orders two points: when their Y values differ by more than 0.001 the lower Y comes first,
    ''' otherwise the lower X, both compared after rounding to 5 decimals with a 0.00001 margin, so
    ''' near-equal values put ept first. For (0, 3) and (0, 1) LeftCurve becomes (0, 1). Passing the
    ''' same variables as input and output works because bpt and ept are ByVal copies taken before
    ''' either output is assigned.
    ''' </summary>
    Public Shared Sub GetLocationLeftAndRight(ByVal bpt As XYZ, ByVal ept As XYZ, ByRef LeftCurve As XYZ, ByRef RightCurve As XYZ)

        If Math.Abs(bpt.Y - ept.Y) > 0.001 Then
            'Y方向差值较大时，Y小的点在前
            If Math.Round(bpt.Y, 5) + 0.00001 < Math.Round(ept.Y, 5) Then
                RightCurve = ept
                LeftCurve = bpt
            Else
                RightCurve = bpt
                LeftCurve = ept
            End If
        ElseIf Math.Abs(bpt.Y - ept.Y) <= 0.001 AndAlso Math.Abs(bpt.Y - ept.Y) >= 0.000 Then
            'Y基本相等时，X小的点在前
            If Math.Round(bpt.X, 5) + 0.00001 < Math.Round(ept.X, 5) Then
                RightCurve = ept
                LeftCurve = bpt
            Else
                RightCurve = bpt
                LeftCurve = ept
            End If
        Else
            RightCurve = ept
            LeftCurve = bpt
        End If

    End Sub

    '20220730
    Public Shared Function GetReversedCurve(ByVal curve As Curve) As Curve
        ' 按方向返回曲线，用于筏板筋

        Dim stPt As XYZ = New XYZ(curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, 0)
        ' Keeps or reverses a curve by the counter-clockwise angle of its end-minus-start vector
        ' from +X: angles from 3π/4 up to but not including 7π/4 reverse it and all others keep
        ' it, so an angle of π reverses and π/2 keeps.
        Dim edPt As XYZ = New XYZ(curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, 0)

        '单位向量x
        Dim Xposy As New XYZ(1, 0, 0)
        '筏板筋的方向向量(第二个点-第一个点)
        Dim ln As XYZ = curve.GetEndPoint(1) - curve.GetEndPoint(0)
        '逆时针旋转，k与x正方向夹角
        Dim ang = GeometryCalculation.GetAngleCounterClockWise(Xposy, ln)

        If ang >= 0 AndAlso ang < Math.PI / 4 * 3 Then
            '不翻转
            '返回钢筋起始端
            Return curve

        ElseIf ang >= Math.PI / 4 * 3 AndAlso ang < Math.PI / 4 * 7 Then
            '翻转 
            Return curve.CreateReversed

        ElseIf ang > Math.PI / 4 * 7 Then
            '不翻转
            '返回钢筋起始端
            Return curve
        Else
            Return curve
        End If

    End Function

    ''' <summary>
    ''' Moves each end point vertically onto the plane of ProjectFace, keeping X and Y: solving N·(P
    ''' - O) = 0 for Z gives Z = O.Z - (N.X(x - O.X) + N.Y(y - O.Y)) / N.Z, so a flat face at Z = 10
    ''' with normal (0, 0, 1) puts both ends at 10. Lines stay lines; an arc is rebuilt through its
    ''' moved ends and a point from GetCenterPtForCurve at the end height; other curve types give
    ''' Nothing. Faces from GetTopFloorPlanarFce have N.Z above 0.1, so the division is defined.
    ''' </summary>
    Public Shared Function CurveProjectFace(ByVal curve As Curve, ByVal ProjectFace As PlanarFace) As Curve
        Dim st As Double = ProjectFace.Origin.Z - (ProjectFace.FaceNormal.X * (curve.GetEndPoint(0).X - ProjectFace.Origin.X) + ProjectFace.FaceNormal.Y * (curve.GetEndPoint(0).Y - ProjectFace.Origin.Y)) / ProjectFace.FaceNormal.Z
        Dim et As Double = ProjectFace.Origin.Z - (ProjectFace.FaceNormal.X * (curve.GetEndPoint(1).X - ProjectFace.Origin.X) + ProjectFace.FaceNormal.Y * (curve.GetEndPoint(1).Y - ProjectFace.Origin.Y)) / ProjectFace.FaceNormal.Z
        Dim sts As New XYZ(curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, st)
        Dim ets As New XYZ(curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, et)
        Dim resCurve As Curve = Nothing
        If TypeOf curve Is Line Then
            resCurve = Line.CreateBound(sts, ets)
        ElseIf TypeOf curve Is Arc Then
            Dim centerPt As XYZ = GeometryGraphy.GetCenterPtForCurve(curve)
            Dim pt As New XYZ(centerPt.X, centerPt.Y, et)
            resCurve = Arc.Create(sts, ets, pt)
        End If

        Return resCurve
    End Function

    '启用分析模型
    Private Shared Sub SetAnalyticalModel(ByVal doc As Document, ByVal elem As Element)
        ' Writes 0 to the element's STRUCTURAL_ANALYTICAL_MODEL parameter when it exists and is
        ' writable; a Nothing element, a missing parameter or a read-only one is left alone.
        ' DrawBeam, DrawFoundationBeam, DrawBoard, DrawRFBoard and both wall functions call it
        ' right after creation.
        If elem Is Nothing Then Return
        Dim para As Parameter = elem.Parameter(BuiltInParameter.STRUCTURAL_ANALYTICAL_MODEL)
        If para Is Nothing Then Return
        If Not para.IsReadOnly Then
            para.Set(0)
        End If
    End Sub

    ''' <summary>
    ''' Returns the FamilyInstance with the highest integer id in the document, which the mirror
    ''' paths of DrawColumn and DrawIF take to be the copy MirrorElement just made; this holds only
    ''' if no other FamilyInstance is created between the mirror and this call. With no
    ''' FamilyInstance at all it looks up id -1.
    ''' </summary>
    Private Shared Function GetMirrorElement(ByVal doc As Document) As Element
        Dim eleLst As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).ToElements()
        Dim maxId As Integer = -1
        For i As Integer = 0 To eleLst.Count - 1
            Dim id As Integer = eleLst(i).Id.IntegerValue
            If maxId < id Then maxId = id
        Next
        Return doc.GetElement(New ElementId(maxId))
    End Function

    ''' <summary>
    ''' 缩放视图到点
    ''' </summary>
    ''' <param name="uiDoc"></param>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <remarks></remarks>
    Public Shared Sub CenterInView(ByVal uiDoc As Autodesk.Revit.UI.UIDocument, ByVal pt1 As MxDrawPoint, ByVal pt2 As MxDrawPoint)
        ' Zooms every open UI view, not only the active one, to the rectangle spanned by the two
        ' points; the MxDrawPoint coordinates are used as they are, with no unit conversion.
        Dim views As IList(Of Autodesk.Revit.UI.UIView) = uiDoc.GetOpenUIViews()
        Dim xyz1 As XYZ = New XYZ(pt1.x, pt1.y, pt1.z)
        Dim xyz2 As XYZ = New XYZ(pt2.x, pt2.y, pt2.z)
        For Each view As Autodesk.Revit.UI.UIView In views
            view.ZoomAndCenterRectangle(xyz1, xyz2)
        Next
    End Sub

    ''' <summary>
    ''' Returns a 3D view named Name, built as an isometric view of the first ThreeDimensional
    ''' ViewFamilyType found. If the active view is already that view it is returned unchanged;
    ''' otherwise an existing view of that name is deleted when bOver is True or the user answers
    ''' Yes, and Nothing is returned on No. The work runs in its own Transaction, so no other
    ''' transaction may be open on doc when this is called; errors are shown in a message box.
    ''' </summary>
    Public Shared Function Create3DView(ByVal doc As Document, ByVal Name As String, Optional ByVal bOver As Boolean = True) As View3D
        Dim vid As ElementId = Nothing
        Dim views As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.ViewFamilyType)).ToElements()
        For Each ele As Element In views
            Dim vft = TryCast(ele, ViewFamilyType)
            If vft Is Nothing Then Continue For
            If vft.ViewFamily = ViewFamily.ThreeDimensional Then
                vid = vft.Id
                Exit For
            End If
        Next

        Dim view3 = GetView3D(doc, Name)
        If view3 IsNot Nothing Then
            ' Returning doc.ActiveView relies on the name match having found a View3D, since the
            ' function's result type is View3D.
            If doc.ActiveView.Id = view3.Id Then
                '当前视图不动，绘制的构件能在视图中显示,或不建视图
                Return doc.ActiveView
            End If
        End If

        Dim res As View3D = Nothing

        Dim transOutline As New Autodesk.Revit.DB.Transaction(doc, "New View3D")
        transOutline.Start()
        Try
            If view3 IsNot Nothing Then
                If bOver Then
                    doc.Delete(view3.Id)
                Else
                    If Autodesk.Revit.UI.TaskDialog.Show("提示：", Name & " 已存在！是否覆盖该视图？", Autodesk.Revit.UI.TaskDialogCommonButtons.Yes Or Autodesk.Revit.UI.TaskDialogCommonButtons.No) = Autodesk.Revit.UI.TaskDialogResult.Yes Then
                        doc.Delete(view3.Id)
                    Else
                        Return Nothing
                    End If
                End If
            End If

            res = View3D.CreateIsometric(doc, vid)
            res.Name = Name

            Dim workplaneelem As Parameter = res.Parameter(BuiltInParameter.VIEWER_WORK_PLANE)
            If workplaneelem IsNot Nothing Then
                ' ElementId(-1) is the invalid id, which clears the view's work plane setting.
                workplaneelem.Set(New ElementId(-1))
            End If
            Dim crop As Parameter = res.Parameter(BuiltInParameter.VIEWER_ANNOTATION_CROP_ACTIVE)
            If crop IsNot Nothing AndAlso Not crop.IsReadOnly Then
                crop.Set(4095)
            End If

            ' Each category's visibility is set in its own Try, so a category that refuses the
            ' change does not stop the rest.
            For Each cate As Category In doc.Settings.Categories
                Try
                    RevitLibIxreVik.RevitVersionClass.SetVisibility(res, cate, True)
                Catch ex As Exception

                End Try
            Next
            res.Parameter(BuiltInParameter.VIEWER_DETAIL_LEVEL).Set(4)
        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)
        Finally
            ' Commit runs after an error or an early Return as well, so changes made before that
            ' point are kept, including the deletion of an old view when creating the new one then
            ' fails.
            transOutline.Commit()
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Returns the first View3D whose name matches exactly, with case-sensitive comparison, or
    ''' Nothing.
    ''' </summary>
    Private Shared Function GetView3D(ByVal doc As Document, ByVal name As String) As View3D
        Dim coll As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(View3D))
        For Each ele In coll.ToElements
            Dim v3d As View3D = ele
            If v3d.Name = name Then Return v3d
        Next
        Return Nothing
    End Function

#End Region

End Class
