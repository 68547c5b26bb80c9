' RebarEngine.CalculateDocumentBase and ProjectFileInfo: the rebar engine's project document, which PubModule.CalDoc
' holds, and the file facts it is made with; absent from the tree, written from their callers (031 PubModule,
' 027 CalculateDocument, 009 TestDocument, the settings pages of 026 and the reports of 032), with only the members
' that the callers use. The document is a template: the host part (027 CalculateDocument) overrides the hooks that
' read its model. The engine's result store (CalResultMgr, with the error list that JudgeBox fills: ErrorData and
' SteelModuleDb) and its project tables (PrjMgr: hooks, bends, accuracy) stand on records that the tree lacks and stay out.

''' <summary>
''' 工程文件信息: the program's system folder (SysPath, ending in "\"; the GjConfig settings files and the default
''' database lie under it) and the project file (PrjectPathName, its full path; PrjectName, its file name). An unsaved
''' project has an empty path.
''' </summary>
Public Class ProjectFileInfo
    Public ReadOnly Property SysPath As String
    Public ReadOnly Property PrjectPathName As String
    Public ReadOnly Property PrjectName As String

    Private Sub New(sysPath As String, prjectPathName As String)
        Me.SysPath = If(sysPath, "")
        Me.PrjectPathName = If(prjectPathName, "")
        Me.PrjectName = Me.PrjectPathName.Substring(Me.PrjectPathName.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Sub

    Public Shared Function Create(sysPath As String, prjectPathName As String) As ProjectFileInfo
        Return New ProjectFileInfo(sysPath, prjectPathName)
    End Function
End Class

''' <summary>
''' 计算文档: the document of the open project, made by the host part (027 CalculateDocument) and handed to the
''' engine by InitRebarEngine.
''' </summary>
Public MustInherit Class CalculateDocumentBase
    Public ReadOnly Property PrjFileInfo As ProjectFileInfo

    Protected Sub New(pPrjFileInfo As ProjectFileInfo)
        PrjFileInfo = pPrjFileInfo
    End Sub

    ''' <summary>The program's system folder, ending in "\".</summary>
    Public ReadOnly Property SysPath As String
        Get
            Return PrjFileInfo.SysPath
        End Get
    End Property

    ''' <summary>
    ''' 是否工程计算: a calculation of the whole project is running, whose elements the host has registered in ElemMgr
    ''' beforehand (else each element is wrapped when it is asked for).
    ''' </summary>
    Public Property IsPro As Boolean
    ''' <summary>
    ''' 是否工程: set by the host while it calculates the project as such; outside it the host hands one component
    ''' class to another's calculator (027 OnCreateCptCalBase).
    ''' </summary>
    Public Property IsProject As Boolean
    ''' <summary>构件管理: the elements of the calculation run.</summary>
    Public Property ElemMgr As New CustomElementManager

    ''' <summary>创建计算对象: the calculation object of the model's element with this id (Nothing where there is none).</summary>
    Public Function CreateCalBase(id As Integer) As Calculate.CalBase
        Return OnCreateCalBase(id, False)
    End Function

    ''' <summary>
    ''' The element's calculation object for the property pages: its properties and settings only, without the
    ''' location and solids that a calculation needs.
    ''' </summary>
    Public Function CreateCalBase2(id As Integer) As Calculate.CalBase
        Return OnCreateCalBase(id, True)
    End Function

    ''' <summary>
    ''' The host's part of CreateCalBase: isFunction asks for the properties only (the function pages), without the
    ''' location and solids that a calculation needs.
    ''' </summary>
    Protected MustOverride Function OnCreateCalBase(id As Integer, isFunction As Boolean) As Calculate.CalBase

    ''' <summary>
    ''' 创建计算类型: the type (family symbol) with this id; with a level, also its property sets on that level.
    ''' </summary>
    Public MustOverride Function CreateCalBaseType(obj As Integer, Optional levelId As Integer = -1) As Calculate.CalBaseType

    ''' <summary>创建计算梁: the beam, with all its spans, that the element with this id belongs to.</summary>
    Public Function CreateCalBeam(griderObj As Integer, Optional isTs As Boolean = False) As Calculate.CalBeam
        Return OnCreateCalBeam(griderObj, isTs)
    End Function

    Protected MustOverride Function OnCreateCalBeam(griderObj As Integer, Optional isTs As Boolean = False) As Calculate.CalBeam

    ''' <summary>创建计算大钢筋: the rebar calculator of this component class for the element; Nothing for a class without one.</summary>
    Public Function CreateCptCalBase(Cbase As Calculate.CalBase, className As String) As CptCalBase
        Return OnCreateCptCalBase(Cbase, className)
    End Function

    Protected MustOverride Function OnCreateCptCalBase(Cbase As Calculate.CalBase, className As String) As CptCalBase

    Private mLevelMgr As CalLevelManager

    ''' <summary>楼层管理: the project's storeys, read from the model once (GetCalLevelManager) until ClearCacheData.</summary>
    Public ReadOnly Property LevelMgr As CalLevelManager
        Get
            If mLevelMgr Is Nothing Then mLevelMgr = GetCalLevelManager()
            Return mLevelMgr
        End Get
    End Property

    ''' <summary>The host's part of LevelMgr: the storeys of the model.</summary>
    Protected MustOverride Function GetCalLevelManager() As CalLevelManager

    ''' <summary>The storey of the element with this id (its calculation object's), Nothing where there is none.</summary>
    Public Overridable Function GetCalLevelByElmentId(objId As Integer) As CalLevel
        Dim pCal As Calculate.CalBase = CreateCalBase2(objId)
        If pCal Is Nothing Then Return Nothing
        Return pCal.Level
    End Function

    ''' <summary>柱外直线对象: the outline of the element as the calculators draw it.</summary>
    Public MustOverride Function GetLimbObjByEle(ele As Calculate.CalBase) As CadLib.GraphicsBlock

    ''' <summary>Whether the node settings of the type must be brought up to date (see the host's override).</summary>
    Public MustOverride Function GetIssPro(symbol As Calculate.CalBase, pubid As Integer, className As String) As Boolean

    ''' <summary>
    ''' 相交构件: the calculation objects of the elements that meet pCal, within range, of the component classes that
    ''' CNStr lists (comma-separated; Nothing for any).
    ''' </summary>
    Public Function OfCross(pCal As Calculate.CalBase, Optional CNStr As String = Nothing, Optional range As Double = 10) As List(Of Calculate.CalBase)
        Return ToCalBases(OnOfCross(pCal, CNStr, range))
    End Function

    ''' <summary>The host's part of OfCross: the model's elements that meet pCal; without a host's model, none.</summary>
    Protected Overridable Function OnOfCross(pCal As Calculate.CalBase, Optional CNStr As String = Nothing, Optional range As Double = 10) As List(Of ICustomElementBase)
        Return New List(Of ICustomElementBase)
    End Function

    ''' <summary>The calculation objects of the elements of the component class ClassName inside the box, within range.</summary>
    Public Function OfBox(box As CXSolidClass.CxBoundingBox, ClassName As String, Optional range As Double = 10) As List(Of Calculate.CalBase)
        Return ToCalBases(OnOfBox(box, ClassName, range))
    End Function

    ''' <summary>The host's part of OfBox: the model's elements in the box; without a host's model, none.</summary>
    Protected Overridable Function OnOfBox(box As CXSolidClass.CxBoundingBox, ClassName As String, Optional range As Double = 10) As List(Of ICustomElementBase)
        Return New List(Of ICustomElementBase)
    End Function

    ''' <summary>The calculation objects of the elements; an element that has none is left out.</summary>
    Private Function ToCalBases(elems As List(Of ICustomElementBase)) As List(Of Calculate.CalBase)
        Dim result As New List(Of Calculate.CalBase)
        If elems Is Nothing Then Return result
        For Each pElem As ICustomElementBase In elems
            Dim pCal As Calculate.CalBase = CreateCalBase(pElem.Id)
            If pCal IsNot Nothing Then result.Add(pCal)
        Next
        Return result
    End Function

    ''' <summary>清除缓存: forgets what the document read from the model (the storeys), so the next use reads it again.</summary>
    Public Overridable Sub ClearCacheData()
        mLevelMgr = Nothing
    End Sub
End Class
