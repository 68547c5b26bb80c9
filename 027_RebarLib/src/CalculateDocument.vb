Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB
Imports CXSolidClass
Imports RebarFunc.DB
Imports RevitTranCxSolid
Imports RevitTranCxSolid.TransformCxAndRvt
Imports RebarFunc.FilterElementClass
Imports RebarFunc
Imports RebarEngine
Imports RevitLib.RevitDBOClass

''' <summary>
''' Supplies the Revit-specific implementations of the overridable members of CalculateDocumentBase;
''' the one cache it adds, the level list, is reset together with the base caches in ClearCacheData.
''' </summary>
Public Class CalculateDocument
    Inherits CalculateDocumentBase

    ''' <summary>
    ''' Passes the project file info straight to the base document; no further state is prepared
    ''' here.
    ''' </summary>
    Public Sub New(pPrjFileInfo As ProjectFileInfo)
        MyBase.New(pPrjFileInfo)
    End Sub

    ''' <summary>
    ''' 根据document和ele创建当前所在的图纸的CInstance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function CreateCInstance(elemid As Integer, isFunction As Boolean) As RebarFunc.DB.CInstance
        ' Returns a CInstance with initialised properties, cross-linked with its CustomElement:
        ' the custom element receives the CInstance through SetPlatformObj, and the CInstance
        ' keeps the custom element in CusElement. isFunction only selects the property parameter
        ' type used by InitAllProperty, ToFunction when True and ToEngine when False. Ids below 1
        ' give Nothing at once, as do elements for which no CustomElement or no CInstance can be
        ' made.
        If elemid < 1 Then
            Return Nothing
        End If
        Dim customElement As RebarFunc.CustomElement = Nothing
        ' With IsPro set, the custom element comes only from the ElemMgr cache; otherwise it is
        ' built from the live document element and registered in ElemMgr, so later id lookups
        ' through the manager can find it.
        If IsPro Then
            customElement = CType(ElemMgr.GetCustomBoxById(elemid), RebarFunc.CustomElement)
        Else
            Dim elem As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(elemid))

            customElement = RebarFunc.FilterElementClass.GetCustomElement(RebarFunc.PubModule.m_doc, elem)
            If Not customElement Is Nothing Then
                ElemMgr.AddCustomElement(customElement)
            End If
        End If

        If customElement Is Nothing Then
            Return Nothing
        End If
        ' The level stored on the custom element is passed in, so the CInstance is created for the
        ' storey that element belongs to.
        Dim pCElement As RebarFunc.DB.CInstance = RebarFunc.DB.CElementCreate.CreateCInstance(RebarFunc.PubModule.m_doc, CType(customElement.Elem, Element), customElement.Level)
        If pCElement IsNot Nothing Then
            customElement.SetPlatformObj(pCElement)
            Dim paramOption As New RebarFunc.DB.ParamOptions
            If isFunction Then
                paramOption.PropertyParamType = RebarFunc.DB.EPropertyParamType.ToFunction
            Else
                paramOption.PropertyParamType = RebarFunc.DB.EPropertyParamType.ToEngine
            End If
            pCElement.InitAllProperty(paramOption)
            pCElement.CusElement = customElement
        End If
        Return pCElement
    End Function

    ''' <summary>
    ''' Lazily filled cache of all level elements; Nothing means not loaded yet, and ClearCacheData
    ''' puts it back to Nothing so the next read queries the document again.
    ''' </summary>
    Private _ListAllLevels As List(Of Element)
    Public ReadOnly Property ListAllLevels() As List(Of Element)
        Get
            If _ListAllLevels Is Nothing Then
                ' The levels are read from Func.PubModule.doc, a different document holder from
                ' the RebarFunc.PubModule.m_doc used by the other methods of this class.
                _ListAllLevels = RebarFunc.RebarPublicClass.GetAllLevels(Func.PubModule.doc)
            End If
            Return _ListAllLevels
        End Get
    End Property

    ''' <summary>
    ''' 获取所有标高
    ''' </summary>
    ''' <returns></returns>
    Protected Overrides Function GetCalLevelManager() As CalLevelManager
        ' Builds one CalLevel per floor level returned by RevitFloorClass.GetFloorLevels, keeping
        ' the Revit id, the name, a storey number read from a level property, the elevation in
        ' metres and the level's extended data.
        Dim levellist As List(Of Level) = RevitLib.RevitFloorClass.GetFloorLevels(RebarFunc.PubModule.m_doc)
        Dim pCalLevelMgr As New CalLevelManager
        For Each lev As Level In levellist
            ' Revit elevations are in feet; 304.8 turns them into millimetres and the division by
            ' 1000 into metres, so an elevation of 10 ft becomes 3048 mm and is stored as 3.048.
            Dim lValue As Double = lev.Elevation * 304.8 / 1000
            Dim levStr As String = RevitLib.RevitDBOClass.GetPropertyValue(lev, EmbedLanguage.GetString(16308), RebarFunc.PubModule.m_doc)
            Dim num As Integer
            ' A blank property counts as storey number 0; any other text goes through CInt, so
            ' non-numeric text raises InvalidCastException and stops the whole manager from being
            ' built.
            If String.IsNullOrWhiteSpace(levStr) Then
                num = 0
            Else
                num = CInt(levStr)
            End If
            Dim pCalLevel As CalLevel = New CalLevel(lev.Id.IntegerValue, lev.Name, num, lValue)
            ' The level's extended data is loaded straight into the new CalLevel's own
            ' ExDataManager before the level joins the manager.
            RebarDbClass.GetExDataArrayManagerData(lev, pCalLevel.ExDataManager)
            pCalLevelMgr.Add(pCalLevel)
        Next
        Return pCalLevelMgr
    End Function

    ''' <summary>
    ''' Builds a type-level calculation object for element id obj. With the default levelId of -1 it
    ''' fills only the identity fields, a class name read from an element property and the rebar
    ''' model. With a level id the element is turned into a CSymble for that level, and its property
    ''' sets, level and pubid are taken over as well. Returns Nothing when the element is missing,
    ''' the level id does not resolve to a Level, or no CSymble can be made.
    ''' </summary>
    Public Overrides Function CreateCalBaseType(obj As Integer, Optional levelId As Integer = -1) As Calculate.CalBaseType
        '创建CalBaseType
        Dim inst As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(obj))
        If inst Is Nothing Then
            Return Nothing
        End If
        If levelId = -1 Then
            Dim calType As New Calculate.CalBaseType
            Dim customEle As New RebarFunc.CustomElement(inst, inst.Id.IntegerValue, calType.ClassName)
            ' On this light path the class name comes from an element property, not from a
            ' CSymble, because none is built here.
            calType.ClassName = RevitLib.RevitDBOClass.GetPropertyValue(inst, EmbedLanguage.GetString(776), RebarFunc.PubModule.m_doc)
            calType.CusElement = customEle
            calType.Id = inst.Id.IntegerValue
            calType.Name = inst.Name
            calType.RebarModel = RevitLib.RevitDBOClass.GetPropertyValue(inst, EmbedLanguage.GetString(34190), RebarFunc.PubModule.m_doc)
            RebarFunc.RebarDbClass.GetExDataArrayManagerData(inst, calType.ExDataManager)
            Return calType
        Else
            Dim levelEle As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(levelId))
            If inst Is Nothing Then
                Return Nothing
            End If
            ' The level id must resolve to a Level element; a missing element or any other element
            ' type ends creation here.
            If levelEle Is Nothing OrElse TypeOf (levelEle) IsNot Level Then
                Return Nothing
            End If

            Dim cSymbl As CSymble = RebarFunc.DB.CElementCreate.CreateCSymble(RebarFunc.PubModule.m_doc, inst, CType(levelEle, Level))
            If cSymbl Is Nothing Then
                Return Nothing
            End If
            Dim paramOption As New ParamOptions
            ' Type objects always initialise their properties in ToFunction mode, whereas in
            ' CreateCInstance the caller chooses the mode.
            paramOption.PropertyParamType = EPropertyParamType.ToFunction
            cSymbl.InitAllProperty(paramOption)
            Dim calType As New Calculate.CalBaseType
            ' The four property sets are assigned from the CSymble only after InitAllProperty has
            ' filled it.
            calType.ProperPro = cSymbl.ProItemArray
            calType.NodeSetPro = cSymbl.GetNodeSetPro
            calType.DJSetPro = cSymbl.GetDJSetPro
            calType.CalcSetPro = cSymbl.GetCalcSetPro
            Dim customEle As New RebarFunc.CustomElement(inst, inst.Id.IntegerValue, calType.ClassName)
            ' The CSymble is attached to the custom element so the platform object can be reached
            ' later through CusElement.
            customEle.SetPlatformObj(cSymbl)
            calType.ClassName = cSymbl.ClassName
            calType.CusElement = customEle
            calType.Id = inst.Id.IntegerValue
            calType.Name = inst.Name
            calType.Level = cSymbl.CalLevel
            calType.Pubid = cSymbl.Pubid
            ' On this path TypeId is set to the element's own id, the same value as Id.
            calType.TypeId = inst.Id.IntegerValue
            calType.RebarModel = RevitLib.RevitDBOClass.GetPropertyValue(inst, EmbedLanguage.GetString(34190), RebarFunc.PubModule.m_doc)
            RebarFunc.RebarDbClass.GetExDataArrayManagerData(inst, calType.ExDataManager)
            Return calType
        End If
    End Function

    ''' <summary>
    ''' 获取柱外直线对象
    ''' </summary>
    ''' <param name="ele"></param>
    ''' <returns></returns>
    Public Overrides Function GetLimbObjByEle(ele As Calculate.CalBase) As CadLib.GraphicsBlock
        ' Hands the Revit element behind ele.CusElement to LimbGraphClass; the DirectCast requires
        ' CusElement.Elem to be a Revit Element and fails otherwise.
        Return RebarFunc.LimbGraphClass.GetLimbObjByEle(RebarFunc.PubModule.m_doc, DirectCast(ele.CusElement.Elem, Element))
    End Function

    ''' <summary>
    ''' 看是否需更新节点设置中是否有增加附着墙
    ''' </summary>
    Public Overrides Function GetIssPro(symbol As Calculate.CalBase, pubid As Integer, className As String) As Boolean
        ' Returns False only when the value from GraphyTransFormClass.GetJMBJ for this symbol,
        ' pubid and class name equals the text of EmbedLanguage.GetString(11176); every other
        ' value gives True.
        Dim strValue As String = RebarFunc.GraphyTransFormClass.GetJMBJ(symbol, pubid, className)
        If strValue = EmbedLanguage.GetString(11176) Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Finds the elements near pCal's Revit element through FilterElementClass.GetDxFilterElement,
    ''' passing CNStr and range (default 10) unchanged, and wraps each one as a CustomElement.
    ''' Elements that cannot be wrapped are dropped, so the result can be shorter than the filter
    ''' output, or empty.
    ''' </summary>
    Protected Overrides Function OnOfCross(pCal As Calculate.CalBase, Optional CNStr As String = Nothing, Optional range As Double = 10) As List(Of ICustomElementBase)
        Dim eles As List(Of Element) = RebarFunc.FilterElementClass.GetDxFilterElement(CType(pCal.CusElement.Elem, Element), CNStr, range)
        Dim customs As New List(Of ICustomElementBase)
        For Each ele As Element In eles
            Dim custom As RebarFunc.CustomElement = RebarFunc.FilterElementClass.GetCustomElement(RebarFunc.PubModule.m_doc, ele)
            If custom Is Nothing Then
                Continue For
            End If
            customs.Add(custom)
        Next
        Return customs
    End Function

    Protected Overrides Function OnOfBox(box As CxBoundingBox, ClassName As String, Optional range As Double = 10) As List(Of ICustomElementBase)
        ' The engine's CxBoundingBox is first converted to a Revit BoundingBoxXYZ, the type
        ' GetDxFilterBox takes; the wrapping and dropping that follow work as in OnOfCross.
        Dim boundBox As Autodesk.Revit.DB.BoundingBoxXYZ = RevitTranCxSolid.TransformCxAndRvt.CxBoundingBoxToRvtBoundingBoxXYZ(box)
        Dim eles As List(Of Element) = RebarFunc.FilterElementClass.GetDxFilterBox(boundBox, ClassName, range)
        Dim customs As New List(Of ICustomElementBase)
        For Each ele As Element In eles
            Dim custom As RebarFunc.CustomElement = RebarFunc.FilterElementClass.GetCustomElement(RebarFunc.PubModule.m_doc, ele)
            If custom Is Nothing Then
                Continue For
            End If
            customs.Add(custom)
        Next
        Return customs
    End Function

    ''' <summary>
    ''' The base caches are cleared first and then the level list, so the next ListAllLevels read
    ''' goes back to the document.
    ''' </summary>
    Public Overrides Sub ClearCacheData()
        MyBase.ClearCacheData()
        _ListAllLevels = Nothing
    End Sub

    ''' <summary>
    ''' 创建计算大钢筋
    ''' </summary>
    Protected Overloads Overrides Function OnCreateCptCalBase(Cbase As Calculate.CalBase, className As String) As CptCalBase

        ' Chooses the rebar calculator for a CalBase by class name and links it back: CBase is set
        ' on every calculator, and BaseGraphy calculators also get InitCreate with the Revit
        ' element plus a fresh engine-mode CInstance. Names that match no case, and the two cases
        ' with empty bodies, return Nothing.
        If RebarEngine.PubModule.CalDoc.IsProject = False Then
            ' Outside project mode (CalDoc.IsProject False), the name from GetString(3826) is
            ' rewritten to the one from GetString(3240), so it falls into the PlankHoleBqjCalc
            ' case below.
            If className = EmbedLanguage.GetString(3826) Then
                className = EmbedLanguage.GetString(3240)
            End If
        End If
        Dim pCpt As CptCalBase = Nothing
        ' The case labels are largely the same class names that CreateCalculateBaseByCElement
        ' switches on, so the CalBase subtype and its calculator are picked from the same name.
        Select Case className
            Case EmbedLanguage.GetString(34202)
                pCpt = New KJPoleClass()
            Case EmbedLanguage.GetString(34212)
                pCpt = New GZPoleClass()
            Case EmbedLanguage.GetString(34222)
                pCpt = New QZPoleClass()
            Case EmbedLanguage.GetString(34230)
                ' Two class names share NewTWallClass here, just as two names further down share
                ' NewQTWallClass.
                pCpt = New NewTWallClass()
            Case EmbedLanguage.GetString(34240)
                pCpt = New NewTWallClass()
            Case EmbedLanguage.GetString(34250)
                pCpt = New WallOpeningClass()
            Case EmbedLanguage.GetString(34264)
                pCpt = New NewQTWallClass()
            Case EmbedLanguage.GetString(34276)
                pCpt = New NewQTWallClass()
            Case EmbedLanguage.GetString(19354)
                pCpt = New NewUDWallClass()
            Case EmbedLanguage.GetString(33406)
                pCpt = New NewBreastBoardClass()
            Case EmbedLanguage.GetString(34288)
                pCpt = New NewKLGirderClass()
            Case EmbedLanguage.GetString(34298)
                pCpt = New NewDLLGirderClass()
            Case EmbedLanguage.GetString(34308)
                pCpt = New NewLTLGirderClass()
            Case EmbedLanguage.GetString(34318)
                pCpt = New NewCLGirderClass()
            Case EmbedLanguage.GetString(34326)
                pCpt = New NewLLGirderClass()
            Case EmbedLanguage.GetString(12890)
                pCpt = New NewJCLGirderClass()
            Case EmbedLanguage.GetString(34334)
                pCpt = New NewGLGirderCalc()
            Case EmbedLanguage.GetString(34342)
                pCpt = New NewCTGirderCalc()
            Case EmbedLanguage.GetString(34350)
                pCpt = New NewQLGirderCalc
            Case EmbedLanguage.GetString(34358)
                pCpt = New NewALGirderCalc
            Case EmbedLanguage.GetString(1392)
                ' Uses the same property test as CreateCalculateBaseByCElement: a value equal to
                ' the GetString(9816) text gives DJCTGriderClass, matching a CalGrider; any other
                ' value gives IndependentFoundationClass, matching a CalFoudation.
                Dim type As String = Cbase.GetProItemValueByName(EmbedLanguage.GetString(9746))
                If type = EmbedLanguage.GetString(9816) Then
                    pCpt = New DJCTGriderClass
                Else
                    pCpt = New IndependentFoundationClass
                End If
            Case EmbedLanguage.GetString(12868)
                pCpt = New StripFoundationClass
            Case EmbedLanguage.GetString(3240)
                pCpt = New PlankHoleBqjCalc
                ' ClassName is set on this calculator explicitly; in non-project mode this case
                ' also receives the name rewritten at the top of the method.
                pCpt.ClassName = EmbedLanguage.GetString(3240)
            Case EmbedLanguage.GetString(30068)
                pCpt = New RaftSealingSideRebar()
                ' This calculator is given a ClassName (GetString(34774)) that differs from the
                ' case label it matched.
                pCpt.ClassName = EmbedLanguage.GetString(34774)
            Case EmbedLanguage.GetString(34366)
                pCpt = New RaftHaunchingCalc
            Case EmbedLanguage.GetString(34378)
                pCpt = New PlankHaunchingCalc
            Case EmbedLanguage.GetString(34388)
                pCpt = New PlankMjByLine
            Case EmbedLanguage.GetString(34398)
                pCpt = New PlankDjByLine
            Case EmbedLanguage.GetString(34408)
                pCpt = New PlankWdjByLine
            Case EmbedLanguage.GetString(14684)
                pCpt = New PlankKbmjByLine
            Case EmbedLanguage.GetString(34420), EmbedLanguage.GetString(34434)
                pCpt = New PlankFjByLine
            Case EmbedLanguage.GetString(34448)
                pCpt = New PlankFbjByLine
            Case EmbedLanguage.GetString(34460)
                pCpt = New PlankZsbdByLine
            Case EmbedLanguage.GetString(34472)
                pCpt = New PlankKzbdByLine
            Case EmbedLanguage.GetString(34484)
                pCpt = New PlankFsjByLine
            Case EmbedLanguage.GetString(34496)
                pCpt = New PlankMdjCalc
            Case EmbedLanguage.GetString(34508)
                pCpt = New PlankLjCalc
            Case EmbedLanguage.GetString(34518)
                pCpt = New RaftMjByline
            Case EmbedLanguage.GetString(34530)
                pCpt = New RaftDjByLine
            Case EmbedLanguage.GetString(34542)
                pCpt = New RaftZjcjByLine
            Case EmbedLanguage.GetString(34554), EmbedLanguage.GetString(34570)
                ' The CType requires Cbase to be a CalRaftFjDetailLine, which is what
                ' CreateCalculateBaseByCElement builds for these two names; a CalBase of any other
                ' type raises InvalidCastException here.
                pCpt = New RaftFjByLine(CType(Cbase, CalRaftFjDetailLine))
            Case EmbedLanguage.GetString(14696)
                ' Likewise, Cbase must be the CalRaftKbmjDetailLine that
                ' CreateCalculateBaseByCElement creates for this name.
                pCpt = New RaftKbmjByLine(CType(Cbase, CalRaftKbmjDetailLine))
            Case EmbedLanguage.GetString(34586)
                pCpt = New RaftFsjByLine
            Case EmbedLanguage.GetString(34600)
                pCpt = New RaftMdjCalc
            Case EmbedLanguage.GetString(34614)
                pCpt = New RaftLjCalc
            Case EmbedLanguage.GetString(17372)
                pCpt = New NewStairCalcClass
            ' Empty case: pCpt stays Nothing, so this class name gets no calculator.
            Case EmbedLanguage.GetString(1578)
            Case EmbedLanguage.GetString(34626)
                ' The name is rewritten before construction, so if this calculator is a
                ' BaseGraphy, InitCreate receives the GetString(1578) name instead of the one that
                ' matched.
                className = EmbedLanguage.GetString(1578)
                pCpt = New NewRebarToolClass
            Case EmbedLanguage.GetString(34640), EmbedLanguage.GetString(34660), EmbedLanguage.GetString(34674)
                pCpt = New PileFoundationClass
            Case EmbedLanguage.GetString(34692)
                pCpt = New PierClass
            Case EmbedLanguage.GetString(34700)
                pCpt = New PillarCap
            Case EmbedLanguage.GetString(34708)
                pCpt = New CivilDefenseWallClass
            Case EmbedLanguage.GetString(34722)
                pCpt = New WallBaseGraphy()
            ' Empty case: this class name also returns Nothing.
            Case EmbedLanguage.GetString(34734)
            Case EmbedLanguage.GetString(16864), EmbedLanguage.GetString(34744), EmbedLanguage.GetString(34758)
                pCpt = New PostPouringBeltClass()
        End Select
        If pCpt IsNot Nothing Then
            pCpt.CBase = Cbase
            ' BaseGraphy calculators need the Revit element and an engine-mode CInstance. Calling
            ' CreateCInstance with isFunction False also registers the custom element in ElemMgr
            ' again when IsPro is not set.
            If TypeOf (pCpt) Is BaseGraphy Then
                Dim pEle As Element = CType(Cbase.CusElement.Elem, Element)
                Dim cInstance = Me.CreateCInstance(pEle.Id.IntegerValue, False)
                ' className here may differ from Cbase.ClassName because of the rewrites above.
                CType(pCpt, BaseGraphy).InitCreate(RebarFunc.PubModule.m_doc, pEle, className)
                CType(pCpt, BaseGraphy).CElem = cInstance
            End If
        End If
        Return pCpt
    End Function

    ''' <summary>
    ''' 设置计算属性
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="isFunction"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function OnCreateCalBase(id As Integer, isFunction As Boolean) As Calculate.CalBase
        ' Creation happens in two stages: CreateCInstance wraps and initialises the element, then
        ' CreateCalculateBaseByCElement builds the CalBase from it. isFunction is passed to both,
        ' where it picks the property parameter type and decides whether geometry is loaded; if
        ' either stage gives Nothing, the result is Nothing.
        Dim CElem = CreateCInstance(id, isFunction)
        If CElem Is Nothing Then
            Return Nothing
        End If
        Dim calSymbol As Calculate.CalBase = CreateCalculateBaseByCElement(CElem, isFunction)
        If calSymbol Is Nothing Then
            Return Nothing
        End If
        Return calSymbol
    End Function

    ''' <summary>
    ''' 创建CalBeam梁
    ''' </summary>
    ''' <param name="griderObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function OnCreateCalBeam(griderObj As Integer, Optional isTs As Boolean = False) As Calculate.CalBeam
        ' Builds a continuous beam from one girder id. The element's family-type property must not
        ' equal the stair class name and must occur in the allowed-names text.
        ' GetArrangeGriderKsCol then fills reObj with NewGriderInfo spans, CheckSpans validates
        ' their neighbour links, and RebarGriderClass.CreateCalBeam builds the beam.
        Dim ele As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(griderObj))
        Dim reObj As New Collection
        Dim strFamilyType As String = GetPropertyValue(ele, EmbedLanguage.GetString(776), RebarFunc.PubModule.m_doc)
        If strFamilyType = EmbedLanguage.GetString(17372) Then
            Return Nothing
        End If
        ' Contains is a substring test on the allowed-names text, so a value passes when it
        ' appears anywhere in that text, not only as a whole entry.
        If EmbedLanguage.GetString(34788).Contains(strFamilyType) = False Then
            Return Nothing
        End If
        Dim reEle As List(Of ElementId) = Nothing
        ' The cached ListAllLevels is passed in, so levels are queried from the document at most
        ' once per cache lifetime.
        RebarFunc.RebarGriderClass.GetArrangeGriderKsCol(RebarFunc.PubModule.m_doc, ele, reObj, Me.ListAllLevels, reEle)
        ' CheckSpans runs before CreateCalBeam, so missing neighbour links raise RebarException
        ' instead of reaching the beam builder.
        CheckSpans(reObj, isTs)
        Dim pCalBeam As Calculate.CalBeam = RebarFunc.RebarGriderClass.CreateCalBeam(reObj)
        Return pCalBeam
    End Function
    ''' <summary>
    ''' 根据梁的左侧和右侧信息检查会产生错误的数据
    ''' </summary>
    ''' <param name="reObj"></param>
    ''' <param name="isTs">只适用于筒仓的与墙或梁柱相交的情况</param>
    ''' <remarks></remarks>
    Private Sub CheckSpans(reObj As Collection, Optional isTs As Boolean = False)
        ' reObj is a 1-based VB Collection of NewGriderInfo, and a single span passes unchecked.
        ' The first span must have a right neighbour, the last a left one, and each middle span
        ' both; the first failure throws RebarException. Example with three spans: span 1 checks
        ' rightObj, span 3 checks leftObj, and span 2 checks both.
        If reObj.Count > 1 Then
            Dim num As Integer = reObj.Count
            For i As Integer = 1 To num
                Dim [cobj] As NewGriderInfo = CType(reObj.Item(i), NewGriderInfo)
                ' The span's element id and 1-based index are joined into strError, which is then
                ' used as a format string; String.Format fills its placeholder with the text for
                ' the missing side.
                Dim strError As String = EmbedLanguage.GetString(34834) & [cobj].Obj.eleId & EmbedLanguage.GetString(34846) & i & EmbedLanguage.GetString(34854)
                If i = 1 Then
                    If [cobj].rightObj Is Nothing Then
                        Throw New RebarEngine.RebarException(String.Format(strError, EmbedLanguage.GetString(34902)))
                    End If
                ElseIf i = reObj.Count Then
                    If [cobj].leftObj Is Nothing Then
                        Throw New RebarEngine.RebarException(String.Format(strError, EmbedLanguage.GetString(34910)))
                    End If
                Else
                    If [cobj].rightObj Is Nothing Then
                        Throw New RebarEngine.RebarException(String.Format(strError, EmbedLanguage.GetString(34902)))
                    End If
                    If [cobj].leftObj Is Nothing Then
                        Throw New RebarEngine.RebarException(String.Format(strError, EmbedLanguage.GetString(34910)))
                    End If
                End If
            Next
        End If
        '筒仓时还要获取相交墙和梁柱
        If isTs Then
            'eles存储所有的筒仓和与筒仓的相交墙柱的各种相交对象
            Dim eles As New List(Of Element)
            ' In silo mode, for each span this gathers the elements filtered around the span's own
            ' element, then for each ObjCol entry the elements around it plus the entry's element,
            ' and last the span element itself; the same element can appear in eles more than
            ' once.
            Dim num As Integer = reObj.Count
            For i As Integer = 1 To num
                Dim [cobj] As NewGriderInfo = CType(reObj.Item(i), NewGriderInfo)
                '筒仓自身
                Dim list_tmp As List(Of Element) = RebarFunc.FilterElementClass.GetDxFilterElement([cobj].Obj.element)
                eles.AddRange(list_tmp)
                '柱/梁等相交
                For Each nobj As NewGriderInfo In [cobj].ObjCol
                    list_tmp = RebarFunc.FilterElementClass.GetDxFilterElement(nobj.Obj.element)
                    eles.AddRange(list_tmp)
                    eles.Add(nobj.Obj.element)
                Next
                eles.Add([cobj].Obj.element)
            Next
            '处理重复的情况
            Dim newEles As New List(Of Element)
            Dim elesId As New HashSet(Of Integer)
            For Each ele As Element In eles
                If elesId.Contains(ele.Id.IntegerValue) Then
                    Continue For
                End If
                newEles.Add(ele)
            Next

        End If

    End Sub

    ''' <summary>
    ''' 根据元素数据创建计算对象
    ''' </summary>
    Private Function CreateCalculateBaseByCElement(CElem As RebarFunc.DB.CElement, isFunction As Boolean) As Calculate.CalBase
        ' Picks a CalBase subtype from CElem.ClassName, fills the fields shared by all subtypes
        ' from CElem, and runs subtype initialisers; unless isFunction is True, it then loads
        ' location and solids through SetGeometry. Unlisted names fall back to CalOther. Returns
        ' Nothing when a helper such as CreateCalWall gives Nothing, when a detail line has no
        ' host, or when geometry loading fails or throws. A missing host and thrown exceptions are
        ' also reported through JudgeBox.
        Dim id As Integer = CElem.Elem.Id.IntegerValue
        Dim pCal As Calculate.CalBase = Nothing
        If pCal IsNot Nothing Then
            Return pCal
        End If
        Select Case CElem.ClassName
            ' Straight beam classes: when CElem is a CInstance its width goes to Init, and DJGJStr
            ' is always read from an element property.
            Case EmbedLanguage.GetString(34288), EmbedLanguage.GetString(34318), EmbedLanguage.GetString(34326), EmbedLanguage.GetString(34298), EmbedLanguage.GetString(34308), EmbedLanguage.GetString(12890)
                Dim dhi As New Calculate.CalGrider
                If TypeOf CElem Is CInstance Then
                    dhi.Init(CType(CElem, CInstance).GetWidth)
                End If
                dhi.DJGJStr = GetPropertyValue(CElem.Elem, EmbedLanguage.GetString(34928), RebarFunc.PubModule.m_doc)
                pCal = dhi
            ' These beam classes are also built as CalGrider, but their width is passed through
            ' the CalCurveBase view of the object.
            Case EmbedLanguage.GetString(34334), EmbedLanguage.GetString(34350), EmbedLanguage.GetString(34342), EmbedLanguage.GetString(34358)
                Dim dhi As New Calculate.CalGrider
                If TypeOf CElem Is CInstance Then
                    CType(dhi, Calculate.CalCurveBase).Init(CType(CElem, CInstance).GetWidth)
                End If
                pCal = dhi
            Case EmbedLanguage.GetString(34734)
                pCal = New Calculate.CalGriderHaunching
            Case EmbedLanguage.GetString(34202), EmbedLanguage.GetString(34212), EmbedLanguage.GetString(34222)
                ' The CType requires a CInstanceColumn for these class names; any other CElement
                ' type raises InvalidCastException.
                pCal = CreateCalPole(CType(CElem, CInstanceColumn))
            Case EmbedLanguage.GetString(34230), EmbedLanguage.GetString(34240), EmbedLanguage.GetString(19354),
                 EmbedLanguage.GetString(34276), EmbedLanguage.GetString(34264)
                ' CreateCalWall gives Nothing for elements that are not Walls, which makes this
                ' method return Nothing at the pCal check below.
                pCal = CreateCalWall(CElem)
            Case EmbedLanguage.GetString(33406)
                pCal = CreateCalFence(CElem)
            Case EmbedLanguage.GetString(1392)
                ' TypeOf ele Is FamilyInstance 条线基础创建的是 CalFoudation
                Dim type As String = CElem.GetProItemValueByName(EmbedLanguage.GetString(9746))
                If type = EmbedLanguage.GetString(9816) Then
                    pCal = New Calculate.CalGrider
                Else
                    pCal = New Calculate.CalFoudation
                End If
            Case EmbedLanguage.GetString(12868)
                pCal = New Calculate.CalStripFoundation
            Case EmbedLanguage.GetString(34640), EmbedLanguage.GetString(34660), EmbedLanguage.GetString(34674)
                pCal = New Calculate.CalPileFoundation
            Case EmbedLanguage.GetString(34692)
                pCal = New Calculate.CalPier
            Case EmbedLanguage.GetString(34700)
                pCal = New Calculate.CalPillarCap
            Case EmbedLanguage.GetString(3826), EmbedLanguage.GetString(30068)
                pCal = New Calculate.CalBoard
            Case EmbedLanguage.GetString(34378), EmbedLanguage.GetString(34366)
                pCal = New Calculate.CalBoardHaunching
            Case EmbedLanguage.GetString(34388), EmbedLanguage.GetString(34398), EmbedLanguage.GetString(34408),
                 EmbedLanguage.GetString(34508), EmbedLanguage.GetString(34484), EmbedLanguage.GetString(34518), EmbedLanguage.GetString(34542), EmbedLanguage.GetString(34530),
                 EmbedLanguage.GetString(34614), EmbedLanguage.GetString(34586)
                ' All of these line classes share the plain CalDetailLine set up by
                ' InitDetailLine; they differ only in the calculator that OnCreateCptCalBase picks
                ' for each.
                pCal = New Calculate.CalDetailLine
            Case EmbedLanguage.GetString(34496), EmbedLanguage.GetString(34600)
                pCal = New Calculate.CalMdjDetailLine
            Case EmbedLanguage.GetString(34420), EmbedLanguage.GetString(34434)
                pCal = New CalPlankFjDetailLine
            Case EmbedLanguage.GetString(34554), EmbedLanguage.GetString(34570)
                pCal = New CalRaftFjDetailLine
            Case EmbedLanguage.GetString(34448)
                pCal = New Calculate.CalFbjDetailLine
            Case EmbedLanguage.GetString(14684)
                pCal = New CalPlankKbmjDetailLine
            Case EmbedLanguage.GetString(14696)
                pCal = New CalRaftKbmjDetailLine
            Case EmbedLanguage.GetString(34472), EmbedLanguage.GetString(34460)
                pCal = New Calculate.CalBoardStrip
            Case EmbedLanguage.GetString(34918)
                pCal = New Calculate.CalEdge
            Case EmbedLanguage.GetString(17372)
                ' Stairs that fail CheckStair still get a CalStair, with empty run and landing
                ' lists, rather than Nothing.
                pCal = CreateCalStair(CType(CElem, CInstanceStair))
            Case EmbedLanguage.GetString(16864), EmbedLanguage.GetString(34744), EmbedLanguage.GetString(34758)
                pCal = CreateCalPostPouringBelt(CType(CElem, CInstancePostPouringBelt))
            ' Unknown class names get CalOther, so an unrecognised name alone never stops
            ' creation.
            Case Else
                pCal = New Calculate.CalOther
        End Select
        If pCal Is Nothing Then Return Nothing

        ' The shared fields are filled after the Select, so objects built by helpers such as
        ' CreateCalPole receive them too.
        pCal.CalcSetPro = CElem.GetCalcSetPro
        pCal.NodeSetPro = CElem.GetNodeSetPro
        pCal.ProperPro = CElem.ProItemArray
        pCal.DJSetPro = CElem.GetDJSetPro
        pCal.ClassName = CElem.ClassName
        pCal.Id = id
        pCal.Name = CElem.Elem.Name
        pCal.Level = CElem.CalLevel
        pCal.Pubid = CElem.Pubid
        pCal.ExDataManager = CElem.ExDataManager
        ' The CType requires CElem to be a CInstance; for any other CElement type this line raises
        ' InvalidCastException.
        pCal.ComponentLocation = CType(CElem, CInstance).ComponentLocation
        ' The type id is always stored. FamilyTypeName is filled only when the type element has
        ' the built-in model type name parameter.
        If CElem.Elem.GetTypeId IsNot Nothing Then
            pCal.TypeId = CElem.Elem.GetTypeId.IntegerValue
            Dim tempEle As Element = RebarFunc.PubModule.m_doc.GetElement(CElem.Elem.GetTypeId)
            If Not tempEle.Parameter(BuiltInParameter.ALL_MODEL_TYPE_NAME) Is Nothing Then
                pCal.FamilyTypeName = tempEle.Parameter(BuiltInParameter.ALL_MODEL_TYPE_NAME).AsString()
            End If

        End If
        pCal.CusElement = CElem.CusElement
        ' A detail line must resolve a host in InitDetailLine; without one the user is told
        ' through JudgeBox and no CalBase is returned. The subtype initialisers below run only for
        ' objects that pass the CalDetailLine test.
        If TypeOf pCal Is Calculate.CalDetailLine Then
            If Not InitDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, Calculate.CalDetailLine)) Then
                JudgeBox(EmbedLanguage.GetString(34940), pCal)
                Return Nothing
            End If
            ' The raft Kbmj initialiser can only be reached inside the Kbmj branch, so a
            ' CalRaftKbmjDetailLine receives both the support widths and the IsTop flag.
            If TypeOf pCal Is CalKbmjDetailLine Then
                InitKbmjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, CalKbmjDetailLine))
                If TypeOf pCal Is CalRaftKbmjDetailLine Then
                    InitRaftKbmjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, CalRaftKbmjDetailLine))
                End If
            ElseIf TypeOf pCal Is CalRaftFjDetailLine Then
                InitRaftFjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, CalRaftFjDetailLine))
            ElseIf TypeOf pCal Is Calculate.CalFbjDetailLine Then
                InitFbjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, Calculate.CalFbjDetailLine))
            ElseIf TypeOf pCal Is Calculate.CalMdjDetailLine Then
                InitMdjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, Calculate.CalMdjDetailLine))
            End If
        ElseIf TypeOf pCal Is Calculate.CalEdge Then
            InitEdge(CType(CElem, CInstanceEdge), CType(pCal, Calculate.CalEdge))
        End If

        ' With isFunction True, geometry is skipped entirely and location and solids stay unset;
        ' this matches the ToFunction properties CreateCInstance used in that mode.
        If Not isFunction Then
            '把几何设置时报错的异常集中捕捉,界面构件不再详细上报出来的构件,直接显示错误
            Try
                If Not SetGeometry(pCal, CElem.Elem) Then
                    Return Nothing
                End If
            Catch ex As Exception
                ' A CxGeometryException is shown by its message only, while any other exception is
                ' passed whole to JudgeBox. Either way the exception does not propagate and the
                ' element yields Nothing.
                If TypeOf ex Is CxGeometryException Then
                    JudgeBox(ex.Message, pCal)
                Else
                    JudgeBox(ex, pCal)
                End If
                Return Nothing
            End Try
        End If

        Return pCal
    End Function

    '把所有取几何参数集中为一个函数 以下是本过程调用的分过程
    Private Function CreateCalculateBaseByCElement(CElem As RebarFunc.DB.CElement) As Calculate.CalBase
        ' Variant without isFunction. It always loads geometry and reports a False result from
        ' SetGeometry through JudgeBox. Unlike the other overload, it does not pass beam widths
        ' from the CInstance to Init, does not read FamilyTypeName, and returns Nothing silently
        ' when a detail line has no host.
        Dim id As Integer = CElem.Elem.Id.IntegerValue
        Dim pCal As Calculate.CalBase = Nothing
        If pCal IsNot Nothing Then
            Return pCal
        End If
        Select Case CElem.ClassName
            Case EmbedLanguage.GetString(34288), EmbedLanguage.GetString(34318), EmbedLanguage.GetString(34326), EmbedLanguage.GetString(34298), EmbedLanguage.GetString(34308), EmbedLanguage.GetString(12890)
                Dim dhi As New Calculate.CalGrider
                dhi.DJGJStr = GetPropertyValue(CElem.Elem, EmbedLanguage.GetString(34928), RebarFunc.PubModule.m_doc)
                pCal = dhi
            Case EmbedLanguage.GetString(34334), EmbedLanguage.GetString(34350), EmbedLanguage.GetString(34342), EmbedLanguage.GetString(34358)
                Dim dhi As New Calculate.CalGrider
                pCal = dhi
            Case EmbedLanguage.GetString(34734)
                pCal = New Calculate.CalGriderHaunching
            Case EmbedLanguage.GetString(34202), EmbedLanguage.GetString(34212), EmbedLanguage.GetString(34222)
                pCal = CreateCalPole(CType(CElem, CInstanceColumn))
            Case EmbedLanguage.GetString(34230), EmbedLanguage.GetString(34240), EmbedLanguage.GetString(19354),
                 EmbedLanguage.GetString(34276), EmbedLanguage.GetString(34264)
                pCal = CreateCalWall(CElem)
            Case EmbedLanguage.GetString(33406)
                pCal = CreateCalFence(CElem)
            Case EmbedLanguage.GetString(1392)
                Dim type As String = CElem.GetProItemValueByName(EmbedLanguage.GetString(9746))
                If type = EmbedLanguage.GetString(9816) Then
                    pCal = New Calculate.CalGrider
                Else
                    pCal = New Calculate.CalFoudation
                End If
            Case EmbedLanguage.GetString(12868)
                pCal = New Calculate.CalStripFoundation
            Case EmbedLanguage.GetString(34640), EmbedLanguage.GetString(34660), EmbedLanguage.GetString(34674)
                pCal = New Calculate.CalPileFoundation
            Case EmbedLanguage.GetString(34692)
                pCal = New Calculate.CalPier
            Case EmbedLanguage.GetString(34700)
                pCal = New Calculate.CalPillarCap
            Case EmbedLanguage.GetString(3826), EmbedLanguage.GetString(30068)
                pCal = New Calculate.CalBoard
            Case EmbedLanguage.GetString(34378), EmbedLanguage.GetString(34366)
                pCal = New Calculate.CalBoardHaunching
            Case EmbedLanguage.GetString(34388), EmbedLanguage.GetString(34398), EmbedLanguage.GetString(34408),
                 EmbedLanguage.GetString(34508), EmbedLanguage.GetString(34484), EmbedLanguage.GetString(34518), EmbedLanguage.GetString(34542), EmbedLanguage.GetString(34530),
                 EmbedLanguage.GetString(34614), EmbedLanguage.GetString(34586)
                pCal = New Calculate.CalDetailLine
            Case EmbedLanguage.GetString(34496), EmbedLanguage.GetString(34600)
                pCal = New Calculate.CalMdjDetailLine
            Case EmbedLanguage.GetString(34420), EmbedLanguage.GetString(34434)
                pCal = New CalPlankFjDetailLine
            Case EmbedLanguage.GetString(34554), EmbedLanguage.GetString(34570)
                pCal = New CalRaftFjDetailLine
            Case EmbedLanguage.GetString(34448)
                pCal = New Calculate.CalFbjDetailLine
            Case EmbedLanguage.GetString(14684)
                pCal = New CalPlankKbmjDetailLine
            Case EmbedLanguage.GetString(14696)
                pCal = New CalRaftKbmjDetailLine
            Case EmbedLanguage.GetString(34472), EmbedLanguage.GetString(34460)
                pCal = New Calculate.CalBoardStrip
            Case EmbedLanguage.GetString(34918)
                pCal = New Calculate.CalEdge
            Case EmbedLanguage.GetString(17372)
                pCal = CreateCalStair(CType(CElem, CInstanceStair))
            Case EmbedLanguage.GetString(16864), EmbedLanguage.GetString(34744), EmbedLanguage.GetString(34758)
                pCal = CreateCalPostPouringBelt(CType(CElem, CInstancePostPouringBelt))
            Case Else
                pCal = New Calculate.CalOther
        End Select
        If pCal Is Nothing Then Return Nothing

        pCal.CalcSetPro = CElem.GetCalcSetPro
        pCal.NodeSetPro = CElem.GetNodeSetPro
        pCal.ProperPro = CElem.ProItemArray
        pCal.DJSetPro = CElem.GetDJSetPro
        pCal.ClassName = CElem.ClassName
        pCal.Id = id
        pCal.Name = CElem.Elem.Name
        pCal.Level = CElem.CalLevel
        pCal.Pubid = CElem.Pubid
        pCal.ExDataManager = CElem.ExDataManager
        pCal.ComponentLocation = CType(CElem, CInstance).ComponentLocation
        If CElem.Elem.GetTypeId IsNot Nothing Then
            pCal.TypeId = CElem.Elem.GetTypeId.IntegerValue
        End If
        pCal.CusElement = CElem.CusElement
        If TypeOf pCal Is Calculate.CalDetailLine Then
            If Not InitDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, Calculate.CalDetailLine)) Then
                Return Nothing
            End If
            If TypeOf pCal Is CalKbmjDetailLine Then
                InitKbmjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, CalKbmjDetailLine))
                If TypeOf pCal Is CalRaftKbmjDetailLine Then
                    InitRaftKbmjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, CalRaftKbmjDetailLine))
                End If
            ElseIf TypeOf pCal Is CalRaftFjDetailLine Then
                InitRaftFjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, CalRaftFjDetailLine))
            ElseIf TypeOf pCal Is Calculate.CalFbjDetailLine Then
                InitFbjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, Calculate.CalFbjDetailLine))
            ElseIf TypeOf pCal Is Calculate.CalMdjDetailLine Then
                InitMdjDetailLine(CType(CElem, CInstanceBoardLine), CType(pCal, Calculate.CalMdjDetailLine))
            End If
        ElseIf TypeOf pCal Is Calculate.CalEdge Then
            InitEdge(CType(CElem, CInstanceEdge), CType(pCal, Calculate.CalEdge))
        End If

        '把几何设置时报错的异常集中捕捉,界面构件不再详细上报出来的构件,直接显示错误
        Try
            ' A False result from SetGeometry gets its own JudgeBox message here; the isFunction
            ' overload returns Nothing without one.
            If Not SetGeometry(pCal, CElem.Elem) Then
                JudgeBox(EmbedLanguage.GetString(34958), pCal)
                Return Nothing
            End If
        Catch ex As Exception
            If TypeOf ex Is CxGeometryException Then
                JudgeBox(ex.Message, pCal)
            Else
                JudgeBox(ex, pCal)
            End If
            Return Nothing
        End Try
        Return pCal
    End Function

    ''' <summary>
    ''' 取几何轮廓与范围
    ''' </summary>
    ''' <param name="pCalculateBase"></param>
    ''' <param name="pElem"></param>
    ''' <returns></returns>
    Private Overloads Function SetGeometry(pCalculateBase As Calculate.CalBase, pElem As Element) As Boolean
        ' Fills a CalBase with its mirror flag, location and solids. A LocationPoint becomes a
        ' point location with position and rotation, a LocationCurve becomes a curve location, and
        ' any other or missing Location leaves the location as Nothing. Detail lines stop after
        ' the location; any other object returns False unless GetCxSolid finds solids and both the
        ' converted list and the union are present.
        If TypeOf pElem Is FamilyInstance Then
            ' The mirror flag is set only for FamilyInstance elements; other element types keep
            ' whatever the CalBase already holds.
            Dim isMirrored As Boolean = CType(pElem, FamilyInstance).Mirrored
            pCalculateBase.SetIsMirror(isMirrored)
        End If
        '前提 元素已有轮廓参数 非转换
        Dim location As Location = pElem.Location
        Dim cal_loc As Calculate.CalLocation = Nothing
        If location IsNot Nothing Then
            If TypeOf pElem.Location Is LocationPoint Then
                ' A CalGrider needs a curve location, so a point-placed element of that type is
                ' reported and rejected.
                If TypeOf pCalculateBase Is Calculate.CalGrider Then
                    JudgeBox(EmbedLanguage.GetString(34982), pCalculateBase)
                    Return False
                End If
                Dim location_point As LocationPoint = CType(pElem.Location, LocationPoint)
                Dim cPoint As CxXYZ = RevitTranCxSolid.TransformCxAndRvt.RvtXYZToCxXYZ(location_point.Point)
                cal_loc = New Calculate.CalPointLocation(cPoint, location_point.Rotation)
            ElseIf TypeOf pElem.Location Is LocationCurve Then
                Dim location_crv As LocationCurve = CType(pElem.Location, LocationCurve)
                Dim curve As CxCurve = RevitTranCxSolid.TransformCxAndRvt.RvtCurveToCxCurve(location_crv.Curve)
                cal_loc = New Calculate.CalCurveLocation(curve)
            End If
        End If
        ' SetLocation is called even when cal_loc is Nothing, for example when the element has no
        ' Location.
        pCalculateBase.SetLocation(cal_loc)

        ' Detail lines take their curves from InitDetailLine instead of from solids, so they
        ' succeed without any geometry.
        If TypeOf pCalculateBase Is Calculate.CalDetailLine Then
            Return True
        End If
        Dim cxSolids As List(Of CxSolid) = Nothing
        Dim unionSolid As CxSolid = Nothing
        If GetCxSolid(pElem, cxSolids, unionSolid) Then
            '如果不存在几何，不渲染出来
            If unionSolid Is Nothing OrElse cxSolids Is Nothing OrElse cxSolids.Count = 0 Then
                ' GetCxSolid can succeed and still leave an empty list or a Nothing union when
                ' solid conversion yields Nothing; that case is reported here.
                JudgeBox(EmbedLanguage.GetString(34958), pCalculateBase)
                Return False
            End If
        Else
            ' When there are no Revit solids at all, this returns False without a message of its
            ' own; the second CreateCalculateBaseByCElement overload reports such a result.
            Return False
        End If
        pCalculateBase.SetSolid(cxSolids.ToArray(), unionSolid)
        Return True
    End Function

    ''' <summary>
    ''' 获取CxSolid列表和UnionSolid信息
    ''' </summary>
    Private Shared Function GetCxSolid(pElem As Element, ByRef cxSolids As List(Of CxSolid), ByRef unionSolid As CxSolid) As Boolean
        ' Collects solids through GeometryGraphy.GetSolids and converts each one with
        ' RvtSolidToCxSolidNoCheck, skipping any that convert to Nothing. The union is computed
        ' from the Revit solids and converted separately. Returns False only when there are no
        ' Revit solids, and then leaves the ByRef outputs untouched; True can still come with an
        ' empty list or a Nothing union.
        Dim solids As Solid() = RevitGeometryLib.GeometryGraphy.GetSolids(pElem)
        If solids Is Nothing OrElse solids.Count = 0 Then
            Return False
        Else
            cxSolids = New List(Of CxSolid)
            For Each solid As Solid In solids
                Dim cxSolid As CxSolid = RevitTranCxSolid.TransformCxAndRvt.RvtSolidToCxSolidNoCheck(solid)
                If cxSolid Is Nothing Then Continue For
                cxSolids.Add(cxSolid)
            Next
            Dim rvt_unionsolid As Solid = RevitGeometryLib.GeometryCalculation.GetUnionSolid(pElem, solids)
            unionSolid = RevitTranCxSolid.TransformCxAndRvt.RvtSolidToCxSolidNoCheck(rvt_unionsolid)
            Return True
        End If
    End Function

    ''' <summary>
    ''' 该方法取楼梯所有solid，包括跑道界面层，包括平台
    ''' </summary>
    ''' <param name="ele"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetStairSolid(ele As Element) As Solid()
        ' Keeps every other solid from GetSolidsWithNothing: indices 0, 2, 4 and so on when ele is
        ' a Stairs element, and indices 1, 3, 5 and so on otherwise. With six solids, a Stairs
        ' element gets 0, 2 and 4 and any other element gets 1, 3 and 5. It needs
        ' GetSolidsWithNothing to return an array, because Nothing fails at solids.Length.
        Dim solids As Solid() = GetSolidsWithNothing(ele)
        Dim b1 As Boolean = False
        If TypeOf ele Is Stairs Then
            b1 = True
        End If
        Dim listSolid As New List(Of Solid)
        For i As Integer = 0 To solids.Length - 1 Step 2
            If b1 Then
                listSolid.Add(solids(i))
            Else
                listSolid.Add(solids(i + 1))
            End If
        Next
        Return listSolid.ToArray '单数为平台
    End Function

    ''' <summary>
    ''' Returns every Solid in the element's geometry, including those nested in GeometryInstance
    ''' objects, without filtering by volume or faces. Returns Nothing when the element has no
    ''' geometry or when no solids are found.
    ''' </summary>
    Public Shared Function GetSolidsWithNothing(elem As Element) As Solid()
        Dim arreturn As Solid() = Nothing
        Dim opt As Options = New Options
        ' With ComputeReferences True, Revit attaches references to the returned geometry objects.
        opt.ComputeReferences = True
        '设置option信息
        Dim geoelem As GeometryElement = elem.Geometry(opt)
        If geoelem Is Nothing Then
            Return Nothing
        End If
        GetSolidsFromGeometryObjectWithNothing(geoelem, arreturn)
        Return arreturn
    End Function

    ''' <summary>
    ''' Appends each Solid to the ByRef array, which stays Nothing until the first solid and then
    ''' grows by one slot per solid. Instance geometry is flattened recursively through
    ''' GetInstanceGeometry, which returns it in the instance's placed position; curves, meshes and
    ''' other object types are ignored.
    ''' </summary>
    Private Shared Sub GetSolidsFromGeometryObjectWithNothing(geoElem As GeometryElement, ByRef solids As Solid())
        For Each geoObj As GeometryObject In geoElem
            If TypeOf geoObj Is Solid Then
                Dim solid As Solid = CType(geoObj, Solid)
                If solids Is Nothing Then
                    ReDim solids(0)
                Else
                    ' ReDim Preserve to solids.Length adds exactly one slot, because the new upper
                    ' bound is the old length; an array of length 2 becomes length 3.
                    ReDim Preserve solids(solids.Length)
                End If
                solids(solids.Length - 1) = solid
                Continue For
            ElseIf TypeOf geoObj Is GeometryInstance Then
                Dim geoInst As GeometryInstance = CType(geoObj, GeometryInstance)
                Dim instGeoElem As GeometryElement = geoInst.GetInstanceGeometry()
                GetSolidsFromGeometryObjectWithNothing(instGeoElem, solids)
                Continue For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 创建CalPole(柱)对象
    ''' </summary>
    ''' <param name="cElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function CreateCalPole(cElem As CInstanceColumn) As Calculate.CalPole
        ' Builds a CalPole from CInstanceColumn data: section graphics from the family symbol,
        ' instance graphics, the absolute height values, HC, and the ids of the columns above and
        ' below. A missing neighbour column is passed to Init as id 0.
        Dim famiSymbol As Element = cElem.FamilySymble
        Dim columnSectionGraphy As CadLib.GraphicsBlock = cElem.GetColumnSectionGraphy(famiSymbol)
        Dim instanceObj As CadLib.GraphicsBlock = cElem.InstanceObj
        Dim abs_height As Double = cElem.Height
        Dim abs_upHeight As Double = cElem.AbsoluteUpHeight
        Dim abs_downHeight As Double = cElem.AbsoluteDownHeight
        Dim hc As Double = cElem.HC
        Dim up_poleid As Integer = 0
        Dim down_poleid As Integer = 0
        If cElem.mUpPole IsNot Nothing Then
            up_poleid = cElem.mUpPole.Id.IntegerValue
        End If
        If cElem.mDownPole IsNot Nothing Then
            down_poleid = cElem.mDownPole.Id.IntegerValue
        End If

        Dim pole As New Calculate.CalPole
        pole.Init(instanceObj, columnSectionGraphy, abs_height, abs_upHeight, abs_downHeight, hc, up_poleid, down_poleid)
        Return pole
    End Function

    ''' <summary>
    ''' Returns Nothing for elements that are not Walls. outSideDir is the normalised wall
    ''' orientation and inSideDir is its negation, so the two are opposite unit vectors. The class
    ''' name sets type: two names map to normalWall, one to UDWall and two to QTWall, and any other
    ''' name leaves the default.
    ''' </summary>
    Protected Function CreateCalWall(cElem As CElement) As Calculate.CalWall
        If TypeOf cElem.Elem IsNot Wall Then
            Return Nothing
        End If
        Dim orientation As XYZ = CType(cElem.Elem, Wall).Orientation
        ' Here the vector is normalised as a Revit XYZ before conversion; CreateCalFence
        ' normalises after converting to CxXYZ instead.
        orientation = orientation.Normalize()
        Dim calWall As New Calculate.CalWall
        calWall.outSideDir = New CxXYZ(orientation.X, orientation.Y, orientation.Z)
        calWall.inSideDir = -calWall.outSideDir
        If cElem.ClassName = EmbedLanguage.GetString(34230) OrElse cElem.ClassName = EmbedLanguage.GetString(34240) Then
            calWall.type = Calculate.WallTypeName.normalWall
        ElseIf cElem.ClassName = EmbedLanguage.GetString(19354) Then
            calWall.type = Calculate.WallTypeName.UDWall
        ElseIf cElem.ClassName = EmbedLanguage.GetString(34276) OrElse cElem.ClassName = EmbedLanguage.GetString(34264) Then
            calWall.type = Calculate.WallTypeName.QTWall
        End If
        Return calWall
    End Function

    ''' <summary>
    ''' Unlike CreateCalWall, elements that are not Walls still get a CalFence, only without
    ''' direction fields. The side graphics block is always built from the family symbol through
    ''' Func.PubModule.doc.
    ''' </summary>
    Protected Function CreateCalFence(cElem As CElement) As Calculate.CalFence
        Dim calFence As New Calculate.CalFence
        If TypeOf cElem.Elem Is Wall Then
            Dim outSide As XYZ = CType(cElem.Elem, Wall).Orientation
            calFence.outSideDir = New CxXYZ(outSide.X, outSide.Y, outSide.Z).Normalize()
            calFence.inSideDir = -calFence.outSideDir
        End If
        calFence.sideGraphicsBlock = RebarFunc.GraphyTransFormClass.GetFenceSideGraphicsBlock(Func.PubModule.doc, cElem.FamilySymble)
        Return calFence
    End Function

    ''' <summary>
    ''' Needs a host CalBase from the board line; without one it returns False and leaves
    ''' pCalculateBase unchanged. On success it sets the host, the line curves, the rebar text from
    ''' a property and the annotations, all of which later calculators read.
    ''' </summary>
    Private Shared Function InitDetailLine(Celem As CInstanceBoardLine, ByRef pCalculateBase As Calculate.CalDetailLine) As Boolean
        Dim hostCb As Calculate.CalBase = Celem.GetDetailLineHost()
        If hostCb Is Nothing Then
            Return False
        End If
        pCalculateBase.HostCb = hostCb
        pCalculateBase.CXcurves = Celem.GetDetailLines()
        pCalculateBase.RebarInfor = Celem.GetProItemValueByName(EmbedLanguage.GetString(35046))
        pCalculateBase.Annotations = Celem.GetBoardLineAnnotation()
        Return True
    End Function

    ''' <summary>
    ''' The support widths arrive as Double and are stored as Integer through CInt, which rounds to
    ''' the nearest value with ties going to even: 300.6 becomes 301, 250.5 becomes 250 and 251.5
    ''' becomes 252.
    ''' </summary>
    Private Shared Sub InitKbmjDetailLine(Celem As CInstanceBoardLine, ByRef pCalculateBase As CalKbmjDetailLine)

        Dim leftSupportWidth As Double
        Dim rightSupportWidth As Double
        Celem.GetKbmjLeftSupportRightSupportWidth(leftSupportWidth, rightSupportWidth)
        Dim iRightSupportWidth = CInt(rightSupportWidth)
        Dim iLeftSupportWidth = CInt(leftSupportWidth)
        pCalculateBase.LeftSupportWidth = iLeftSupportWidth
        pCalculateBase.RightSupportWidth = iRightSupportWidth
    End Sub

    ''' <summary>
    ''' IsTop is only ever set to True here, when the group value read from the type equals the
    ''' GetString(35070) text; otherwise the existing value is kept.
    ''' </summary>
    Private Shared Sub InitRaftKbmjDetailLine(Celem As CInstanceBoardLine, ByRef pCalculateBase As CalRaftKbmjDetailLine)
        Dim groupEleAsString As String = Celem.GetGroupEleAsValueStringFromTypeId(EmbedLanguage.GetString(35058))
        If groupEleAsString = EmbedLanguage.GetString(35070) Then
            pCalculateBase.IsTop = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the same IsTop rule as InitRaftKbmjDetailLine, using the same group parameter and
    ''' the same comparison text.
    ''' </summary>
    Private Shared Sub InitRaftFjDetailLine(Celem As CInstanceBoardLine, ByRef pCalculateBase As CalRaftFjDetailLine)
        Dim groupEleAsString As String = Celem.GetGroupEleAsValueStringFromTypeId(EmbedLanguage.GetString(35058))
        If groupEleAsString = EmbedLanguage.GetString(35070) Then
            pCalculateBase.IsTop = True
        End If
    End Sub

    Private Shared Sub InitFbjDetailLine(Celem As CInstanceBoardLine, ByRef pCalculateBase As Calculate.CalFbjDetailLine)
        pCalculateBase.FbjIsUnification = Celem.IsFbjArrUnification()
    End Sub

    ''' <summary>
    ''' The edge's own component and each linked component are built by calling CalDoc.CreateCalBase
    ''' again with their ids, so each passes through the full creation chain. Results are added
    ''' without a Nothing check, so LinkComponents can hold Nothing entries; the list is always
    ''' assigned, and is empty when there are no links.
    ''' </summary>
    Private Shared Sub InitEdge(Celem As CInstanceEdge, ByRef pCalculateBase As Calculate.CalEdge)
        Dim SelfCom As Autodesk.Revit.DB.Element = Celem.GetSelfComponent()
        If SelfCom IsNot Nothing Then
            pCalculateBase.SelfComponent = RebarEngine.PubModule.CalDoc.CreateCalBase(SelfCom.Id.IntegerValue)
        End If
        Dim vEles As List(Of Autodesk.Revit.DB.Element) = Celem.GetLinkComponent()
        Dim retEles As New List(Of Calculate.CalBase)
        If vEles IsNot Nothing Then
            For Each ele As Autodesk.Revit.DB.Element In vEles
                Dim calBase As Calculate.CalBase = RebarEngine.PubModule.CalDoc.CreateCalBase(ele.Id.IntegerValue)
                retEles.Add(calBase)
            Next
        End If

        pCalculateBase.LinkComponents = retEles
    End Sub

    ''' <summary>
    ''' L2 is read with GetGroupEleAsStringFromTypeId, while L1, L3 and MdjType use
    ''' GetGroupEleAsValueStringFromTypeId.
    ''' </summary>
    Private Shared Sub InitMdjDetailLine(Celem As CInstanceBoardLine, ByRef pCalculateBase As Calculate.CalMdjDetailLine)
        pCalculateBase.L1 = Celem.GetGroupEleAsValueStringFromTypeId(EmbedLanguage.GetString(35088))
        pCalculateBase.L2 = Celem.GetGroupEleAsStringFromTypeId(EmbedLanguage.GetString(35096))
        pCalculateBase.L3 = Celem.GetGroupEleAsValueStringFromTypeId(EmbedLanguage.GetString(35104))
        pCalculateBase.MdjType = Celem.GetGroupEleAsValueStringFromTypeId(EmbedLanguage.GetString(35112))
    End Sub

    ''' <summary>
    ''' A stair that fails CheckStair yields a CalStair with empty run and landing lists and a new
    ''' CalStairRunType, and the explain text is not used further. Otherwise TransStairRevitToCxData
    ''' fills the runs, the landings and the shared run type before construction.
    ''' </summary>
    Private Function CreateCalStair(cElem As CInstanceStair) As Calculate.CalStair
        Dim explain As String = ""
        If Not CheckStair(cElem.Elem, explain) Then '如果楼梯不符合要求
            Return New Calculate.CalStair(New List(Of Calculate.CalStairRunning), New List(Of Calculate.CalStairLanding), New Calculate.CalStairRunType)
        End If
        Dim calRunType As Calculate.CalStairRunType = Nothing
        Dim calRun As List(Of Calculate.CalStairRunning) = Nothing
        Dim calLand As List(Of Calculate.CalStairLanding) = Nothing
        TransStairRevitToCxData(cElem, calRun, calLand, calRunType)
        Dim calStair As New Calculate.CalStair(calRun, calLand, calRunType)
        Return calStair
    End Function

    ''' <summary>
    ''' 检查楼梯，不符合要求返回False
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckStair(ele As Element, ByRef explain As String) As Boolean
        '构件分手后的，不计算
        explain = EmbedLanguage.GetString(35126)
        ' The checks run in order and explain is set before each group, so on False it holds the
        ' text for the first group that failed: railings, family-instance stairs, non-Stairs
        ' elements or a non-OST_Stairs category, a missing stair number parameter, and last a
        ' first run whose type's nosing parameter value equals the GetString(35378) text.
        If TypeOf ele Is Architecture.Railing OrElse TypeOf ele Is Architecture.TopRail Then
            Return False
        End If
        '来源族主体、需要手工绘制的楼梯，分手后源楼梯仍保留，需要检查
        explain = EmbedLanguage.GetString(35162)
        If TypeOf ele Is FamilyInstance Then '楼梯为族主体
            Return False
        End If
        explain = EmbedLanguage.GetString(35206)
        Dim stairEle As Architecture.Stairs = TryCast(ele, Architecture.Stairs)
        If stairEle Is Nothing Then
            Return False
        End If
        '空心楼梯
        If ele.Category IsNot Nothing AndAlso ele.Category.Id.IntegerValue <> CInt(BuiltInCategory.OST_Stairs) Then
            Return False
        End If
        '没有编号不计算
        explain = EmbedLanguage.GetString(35286)
        If ele.Parameter(BuiltInParameter.STAIRS_NUMBER) Is Nothing Then
            Return False
        End If
        Dim stairRunIds As List(Of ElementId) = stairEle.GetStairsRuns().ToList()
        If stairRunIds.Count > 0 Then
            Dim firstElem As Element = RebarFunc.PubModule.m_doc.GetElement(stairRunIds(0))
            ' Only the first run's type is inspected, and the runs have not been ordered at this
            ' point.
            Dim runtype As String = RebarFunc.PubModule.m_doc.GetElement(firstElem.GetTypeId).Parameter(BuiltInParameter.STAIR_NOSING_PROPERTY).AsValueString
            If runtype.Equals(EmbedLanguage.GetString(35378)) Then
                explain = EmbedLanguage.GetString(35388)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' 直接返回Cx类型的数据，里面包含Rvt数据
    ''' </summary>
    ''' <param name="CElem"></param>
    ''' <remarks></remarks>
    Private Function TransStairRevitToCxData(CElem As CElement, ByRef stairRunList As List(Of Calculate.CalStairRunning), ByRef stairlandList As List(Of Calculate.CalStairLanding), ByRef calRunType As Calculate.CalStairRunType) As Boolean
        ' Always returns True; problems surface as exceptions instead. Runs and landings are
        ' ordered by OrderStairRun using the given parameter names and then converted one by one.
        ' calRunType is filled from the first run only, because SetStairRunAttribute builds it
        ' only while it is Nothing, which holds when the caller passes Nothing as CreateCalStair
        ' does.
        stairRunList = New List(Of Calculate.CalStairRunning)
        stairlandList = New List(Of Calculate.CalStairLanding)
        Dim stairEle As Architecture.Stairs = CType(CElem.Elem, Architecture.Stairs)
        Dim stairRunIds As List(Of ElementId) = stairEle.GetStairsRuns().ToList
        Dim stairLandIds As List(Of ElementId) = stairEle.GetStairsLandings().ToList()
        OrderStairRun(stairRunIds, EmbedLanguage.GetString(35478))
        OrderStairRun(stairLandIds, EmbedLanguage.GetString(35494))
        '先获得所有梯段的 以及梯段类型
        Dim countRun As Integer = stairRunIds.Count
        For index As Integer = 1 To countRun
            Dim stairRunId As ElementId = stairRunIds(index - 1)
            Dim stairRunEle As Element = RebarFunc.PubModule.m_doc.GetElement(stairRunId)
            Dim calRun As New Calculate.CalStairRunning
            calRun.Id = stairRunEle.Id.IntegerValue
            '更新几何信息
            SetGeometry(calRun, stairRunEle)
            Dim explain As String = ""
            ' A run with a zero dimension aborts the whole stair with a RebarException carrying
            ' the text produced by SetStairRunAttribute.
            If Not SetStairRunAttribute(CType(stairRunEle, Architecture.StairsRun), calRun, calRunType, explain) Then
                Throw New RebarEngine.RebarException(explain)
            End If
            ' CusElement is looked up in the ElemMgr cache by id rather than built here; landings
            ' below do the same.
            calRun.CusElement = ElemMgr.GetCustomBoxById(stairRunEle.Id.IntegerValue)
            stairRunList.Add(calRun)
        Next
        '获得所有休息平台
        For Each landid As ElementId In stairLandIds
            Dim stairlandEle As Element = RebarFunc.PubModule.m_doc.GetElement(landid)
            Dim calLand As New Calculate.CalStairLanding
            calLand.Id = stairlandEle.Id.IntegerValue
            SetGeometry(calLand, stairlandEle)
            SetStairLandAttribute(CType(stairlandEle, Architecture.StairsLanding), calLand)
            calLand.CusElement = ElemMgr.GetCustomBoxById(stairlandEle.Id.IntegerValue)
            stairlandList.Add(calLand)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sorts element ids in ascending order of a numeric parameter named column, with values
    ''' rounded to whole millimetres. The values are sorted alone with an exchange sort, then each
    ''' value is mapped back to its id through a Collection keyed by the value's text. Example: ids
    ''' A and B with values 3000 and 0 give listInt [0, 3000] and the order B, A. Lists with 0 or 1
    ''' items are returned unchanged.
    ''' </summary>
    Private Sub OrderStairRun(ByRef listRun As List(Of ElementId), column As String)
        If listRun.Count <= 1 Then
            Return
        End If
        Dim listInt As Double() = New Double(listRun.Count - 1) {}
        Dim dict As New Collection
        ' Any exception while reading values leaves listRun in its original order; this includes
        ' two ids with the same rounded value, because Collection.Add rejects a duplicate key.
        Try
            For i As Integer = 0 To listRun.Count - 1
                Dim ele As Element = Func.PubModule.doc.GetElement(listRun(i))
                Dim dtmp As Double = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(ele, column).AsDouble() * 304.8)
                listInt(i) = dtmp
                dict.Add(listRun(i), dtmp.ToString())
            Next
        Catch ex As Exception
            Return
        End Try

        For i As Integer = 0 To listInt.Length - 2
            For j As Integer = i + 1 To listInt.Length - 1
                If listInt(i) > listInt(j) Then
                    Dim temp As Double = listInt(i)
                    listInt(i) = listInt(j)
                    listInt(j) = temp
                End If
            Next
        Next
        ' listRun is replaced with a new list, which is why it is passed ByRef; callers see the
        ' new order only through their own variable.
        listRun = New List(Of ElementId)
        For Each dtmp As Double In listInt
            Dim elid As ElementId = CType(dict(CStr(dtmp)), ElementId)
            listRun.Add(elid)
        Next

    End Sub

    ''' <summary>
    ''' Reads a run's path and dimensions into calRun, with lengths converted to millimetres and
    ''' rounded; TopElevation and BaseElevation are stored as read, without conversion. Returns
    ''' False with a message when tbWidth, tbHeight, tdHeight or tdWidth is 0; they are tested in
    ''' that order and only the first is reported. explain must be empty on entry, because any
    ''' earlier text also makes the method return False.
    ''' </summary>
    Public Function SetStairRunAttribute(stairRun As Architecture.StairsRun, calRun As Calculate.CalStairRunning, ByRef calRunType As Calculate.CalStairRunType, Optional ByRef explain As String = "") As [Boolean]
        Dim TopElevation As Double = stairRun.TopElevation
        Dim BaseElevation As Double = stairRun.BaseElevation
        ' Example: an ActualRunWidth of 3.9 ft gives 3.9 × 304.8 = 1188.72, which rounds to 1189
        ' mm.
        Dim tdWidth As Double = Math.Round(stairRun.ActualRunWidth * 304.8)   '梯段实际宽度
        Dim tdHeight As Double = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(CType(stairRun, Element), EmbedLanguage.GetString(35506)).AsDouble() * 304.8)
        ' The path curves are converted in the iterator's order; a run without a path leaves
        ' listCxRunPath as an empty list.
        Dim crvloop As CurveLoop = stairRun.GetStairsPath()
        Dim listcrv As New List(Of CxCurve)
        If crvloop IsNot Nothing Then
            Dim it As CurveLoopIterator = crvloop.GetCurveLoopIterator()
            While it.MoveNext()
                Dim crv As Curve = it.Current
                Dim cxcrv As CxCurve = RevitTranCxSolid.TransformCxAndRvt.RvtCurveToCxCurve(crv)
                listcrv.Add(cxcrv)
            End While
        End If
        Dim tbWidth As Double = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(CType(stairRun, Element), EmbedLanguage.GetString(35518)).AsDouble() * 304.8) '梯面宽
        Dim tbHeight As Double = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(CType(stairRun, Element), EmbedLanguage.GetString(35534)).AsDouble() * 304.8) '梯面高
        ' The count is parsed from the parameter's display text with CInt, so non-numeric text
        ' raises InvalidCastException.
        Dim tbCount As Integer = CInt(RevitLib.RevitVersionClass.GetElemParameter(CType(stairRun, Element), EmbedLanguage.GetString(35550)).AsValueString())
        Dim IsTmBeg As Boolean = False
        Dim IsTmEnd As Boolean = False
        ' Each flag is True only when the integer value is exactly 1; any other value leaves it
        ' False.
        If RevitLib.RevitVersionClass.GetElemParameter(CType(stairRun, Element), EmbedLanguage.GetString(35564)).AsInteger() = 1 Then
            IsTmBeg = True
        End If
        If RevitLib.RevitVersionClass.GetElemParameter(CType(stairRun, Element), EmbedLanguage.GetString(35578)).AsInteger() = 1 Then
            IsTmEnd = True
        End If
        Dim StrudDp As Double = 0
        ' Scans every type parameter by definition name; if several match, the last one wins, and
        ' with no match StrudDp stays 0.
        For Each elem As Parameter In RebarFunc.PubModule.m_doc.GetElement(stairRun.GetTypeId()).Parameters
            If elem.Definition.Name = EmbedLanguage.GetString(35592) Then
                StrudDp = Math.Round(elem.AsDouble() * 304.8)
            End If
        Next
        If tbWidth = 0 Then
            explain = EmbedLanguage.GetString(35604) & stairRun.Id.ToString() & EmbedLanguage.GetString(35614)
        ElseIf tbHeight = 0 Then
            explain = EmbedLanguage.GetString(35604) & stairRun.Id.ToString() & EmbedLanguage.GetString(35662)
        ElseIf tdHeight = 0 Then
            explain = EmbedLanguage.GetString(35604) & stairRun.Id.ToString() & EmbedLanguage.GetString(35710)
        ElseIf tdWidth = 0 Then
            explain = EmbedLanguage.GetString(35604) & stairRun.Id.ToString() & EmbedLanguage.GetString(35754)
        End If
        If explain.Length > 0 Then
            Return False
        End If
        calRun.TopElevation = TopElevation
        calRun.BaseElevation = BaseElevation
        calRun.listCxRunPath = listcrv
        calRun.tdHeight = tdHeight
        calRun.tdWidth = tdWidth
        calRun.tbHeight = tbHeight
        calRun.tbWidth = tbWidth
        calRun.tbCount = tbCount
        calRun.StrudDeep = StrudDp
        calRun.IsTmBeg = IsTmBeg
        calRun.IsTmEnd = IsTmEnd
        ' The run type is built once, from the first run that gets this far, and is reused for the
        ' rest of the stair.
        If calRunType Is Nothing Then
            Dim elemType As Element = RebarFunc.PubModule.m_doc.GetElement(stairRun.GetTypeId())
            calRunType = GetStairRunTypeParameter(elemType, StrudDp)
        End If
        Return True
    End Function

    ''' <summary>
    ''' 获取梯段类型信息
    ''' </summary>
    ''' <param name="runType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetStairRunTypeParameter(runType As Element, StrudDeep As Double) As Calculate.CalStairRunType
        ' Builds the CalStairRunType from type parameters converted to millimetres. thickness
        ' stays 0 unless the slab parameter's display text equals the GetString(11176) text;
        ' StrudDeep comes in from the run, and rbdf is kept as display text.
        Dim thickness As Double = 0
        Dim slab As String = RevitLib.RevitVersionClass.GetElemParameter(runType, EmbedLanguage.GetString(35802)).AsValueString()
        If slab.Equals(EmbedLanguage.GetString(11176)) Then
            thickness = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(runType, EmbedLanguage.GetString(35810)).AsDouble() * 304.8)
        End If
        Dim tmThick As Double = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(runType, EmbedLanguage.GetString(35822)).AsDouble() * 304.8)
        Dim tmWidth As Double = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(runType, EmbedLanguage.GetString(35834)).AsDouble() * 304.8)
        Dim rbdf As String = RevitLib.RevitVersionClass.GetElemParameter(runType, EmbedLanguage.GetString(35850)).AsValueString()
        Dim rt As New Calculate.CalStairRunType(runType.Id.IntegerValue, thickness, StrudDeep, tmThick, tmWidth, rbdf)
        Return rt
    End Function

    ''' <summary>
    ''' 赋值给CalStairLanding
    ''' </summary>
    ''' <param name="stairLand"></param>
    ''' <param name="calLand"></param>
    ''' <remarks></remarks>
    Public Sub SetStairLandAttribute(stairLand As Architecture.StairsLanding, ByRef calLand As Calculate.CalStairLanding)
        ' BaseElevation is stored without conversion, while the thickness is converted to
        ' millimetres and rounded to an Integer: 0.5 ft gives 152.4 and is stored as 152.
        Dim BaseElevation As Double = stairLand.BaseElevation   '标高
        Dim height As Integer = CInt(Math.Round(RevitLib.RevitVersionClass.GetElemParameter(CType(stairLand, Element), EmbedLanguage.GetString(35866)).AsDouble() * 304.8)) '平台厚度
        calLand.BaseElevation = BaseElevation
        calLand.Height = height
    End Sub

    ''' <summary>
    ''' Builds a CalPostPouringBelt from its host and its dimensions; the element must be a
    ''' FamilyInstance for the Host cast. The host CalBase is created recursively through
    ''' CalDoc.CreateCalBase, either from the Revit host when there is one or from a numeric id
    ''' stored in a property; with neither, Init receives Nothing as the host.
    ''' </summary>
    Private Function CreateCalPostPouringBelt(pCEle As CInstancePostPouringBelt) As Calculate.CalPostPouringBelt
        Dim pHostBase As Calculate.CalBase = Nothing
        Dim pHost As Element = CType(pCEle.Elem, FamilyInstance).Host
        If pHost IsNot Nothing Then
            pHostBase = RebarEngine.PubModule.CalDoc.CreateCalBase(pHost.Id.IntegerValue)
        Else
            Dim strHostPubid As String = GetPropertyValue(pCEle.Elem, EmbedLanguage.GetString(35876), RebarFunc.PubModule.m_doc)
            ' The property value must be non-blank and numeric before CInt turns it into an
            ' element id; otherwise no host is looked up.
            If Not String.IsNullOrWhiteSpace(strHostPubid) AndAlso IsNumeric(strHostPubid) Then
                Dim hostId As ElementId = New ElementId(CInt(strHostPubid))
                If hostId IsNot Nothing Then
                    pHostBase = RebarEngine.PubModule.CalDoc.CreateCalBase(hostId.IntegerValue)
                End If
            End If
        End If

        Dim elem As Element = pCEle.Elem
        ' StrudDp is read from the instance, while StrudLineDist and the bar dimensions come from
        ' its type element.
        Dim StrudDp As Double = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(elem, EmbedLanguage.GetString(11614)).AsDouble() * 304.8)
        Dim symble As Element = RebarFunc.PubModule.m_doc.GetElement(elem.GetTypeId)
        Dim StrudLineDist As Double = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(symble, EmbedLanguage.GetString(35888)).AsDouble() * 304.8)
        Dim LDiameter As Double = 0
        Dim Alength As Double = 0
        Dim Blength As Double = 0
        Dim LShapeType As String = RevitLib.RevitVersionClass.GetElemParameter(elem, EmbedLanguage.GetString(35898)).AsValueString()
        ' Bar values are read only when the shape text contains the GetString(16830) text;
        ' otherwise LDiameter, Alength and Blength all stay 0. If the shape also contains the
        ' GetString(4162) text, only Alength is read, from the parameter that otherwise supplies
        ' Blength; if not, Alength and Blength come from two different parameters.
        If Not String.IsNullOrWhiteSpace(LShapeType) AndAlso LShapeType.Contains(EmbedLanguage.GetString(16830)) Then
            LDiameter = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(symble, EmbedLanguage.GetString(35904)).AsDouble() * 304.8)
            If LShapeType.Contains(EmbedLanguage.GetString(4162)) Then
                Alength = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(symble, EmbedLanguage.GetString(35914)).AsDouble() * 304.8)
            Else
                Alength = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(symble, EmbedLanguage.GetString(35924)).AsDouble() * 304.8)
                Blength = Math.Round(RevitLib.RevitVersionClass.GetElemParameter(symble, EmbedLanguage.GetString(35914)).AsDouble() * 304.8)
            End If
        End If
        '创建CalPostPouringBelt
        Dim newcalPPB As New Calculate.CalPostPouringBelt()
        newcalPPB.Init(pHostBase, StrudDp, StrudLineDist, LDiameter, Alength, Blength, LShapeType)
        Return newcalPPB
    End Function
End Class
