' Extracts the bars placed in a Revit model for a chosen set of host elements and turns each bar
' into a SteelModuleDb record that is saved through GjResultUtility. The caller fills the public
' eles array and then calls RebarDetailsOfRevitExtraction. That method clears earlier results for
' those hosts, groups every Rebar and RebarInSystem in the model by host id, and walks the hosts
' that have bars. For each host it stores level, category name, result name, note text and
' location in private fields, which SetSteelModule, SetSteelModule1 and CreateSteelModule read, so
' those fields must be set before either builder runs.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports RebarFunc
Imports RebarEngine
Imports RebarEngine.Calculate

Public Class MenberVerfy
    Public doc As Document = Nothing
    Public app As Application = Nothing

    ''' <summary>
    ''' Per-host state, overwritten for each element in RebarDetailsOfRevitExtraction and read later
    ''' by the builders instead of being passed in.
    ''' </summary>
    Private className As String = ""
    Private hzName As String = ""
    Private levelEle As Element = Nothing
    Private zhujie As String = ""
    Private location As String = ""

    ''' <summary>
    ''' Host elements to process; RebarDetailsOfRevitExtraction returns at once when this is Nothing
    ''' or empty.
    ''' </summary>
    Public eles As Element() = Nothing
    Private ParamMgr As CalParamManager = Nothing
    Private customPara As CustomPrjParamBase = Nothing

    ''' <summary>
    ''' Loads the shared bar bitmaps and prepares the project parameter objects; customPara is the
    ''' one later used to map bar types to a category and to initialise each record.
    ''' </summary>
    Public Sub New(ByVal doc As Document)
        Me.doc = doc
        Me.app = doc.Application
        RebarEngine.RebarProperUtility.LoadAllBitmap()
        ParamMgr = CalParamManager.CreateCreatePrjParam(doc)
        customPara = New CustomPrjParamBase
    End Sub

    ''' <summary>
    ''' Groups each Rebar under the string form of its host id, starting a new Collection for an
    ''' unseen key and appending otherwise. The dictionary is shared with CollectRebar1, so one host
    ''' can hold Rebar and RebarInSystem items in the same 1-based Collection.
    ''' </summary>
    Private Sub CollectRebar(ByVal collectot As FilteredElementCollector, ByRef dicEleBar As Dictionary(Of String, Collection))
        If collectot.Count = 0 Then Return
        For Each bar As Rebar In collectot
            Dim hostId As ElementId = bar.GetHostId
            If Not dicEleBar.ContainsKey(hostId.ToString) Then
                Dim barColl As New Collection
                barColl.Add(bar)
                dicEleBar.Add(hostId.ToString, barColl)
            Else
                dicEleBar(hostId.ToString).Add(bar)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same grouping as CollectRebar, applied to RebarInSystem bars.
    ''' </summary>
    Private Sub CollectRebar1(ByVal collectot As FilteredElementCollector, ByRef dicEleBar As Dictionary(Of String, Collection))
        If collectot.Count = 0 Then Return
        For Each bar As RebarInSystem In collectot
            Dim hostId As ElementId = bar.GetHostId
            If Not dicEleBar.ContainsKey(hostId.ToString) Then
                Dim barColl As New Collection
                barColl.Add(bar)
                dicEleBar.Add(hostId.ToString, barColl)
            Else
                Dim barColl As Collection = dicEleBar(hostId.ToString)
                barColl.Add(bar)
                dicEleBar(hostId.ToString) = barColl
            End If
        Next
    End Sub

    Public Sub RebarDetailsOfRevitExtraction()
        If eles Is Nothing OrElse eles.Length = 0 Then Return
        Dim idStr As String = ""
        For Each ele As Element In eles
            idStr &= "'" & ele.Id.ToString & "',"
        Next
        ' Drops the trailing comma: ids 101 and 102 give "'101','102',", which becomes
        ' "'101','102'". Stored results for every element in eles are deleted before any bar is
        ' read, so a host whose bars all yield no record ends up with no rows.
        idStr = idStr.TrimEnd(","c)
        'b.先删除图纸中对应的数据
        GjResultUtility.Delete_Revit_GJ_Compute_Result(idStr)
        Dim levels As List(Of Element) = RebarPublicClass.GetAllLevels(doc)
        ' Both collectors query the document held in RebarFunc.PubModule.m_doc rather than the doc
        ' field, and they cover the whole model, not just eles.
        Dim collector1 As FilteredElementCollector = New FilteredElementCollector(RebarFunc.PubModule.m_doc).OfClass(GetType(Rebar))
        Dim collector2 As FilteredElementCollector = New FilteredElementCollector(RebarFunc.PubModule.m_doc).OfClass(GetType(RebarInSystem))
        Dim dicEleBar As New Dictionary(Of String, Collection)
        CollectRebar(collector1, dicEleBar)
        CollectRebar1(collector2, dicEleBar)
        If dicEleBar Is Nothing OrElse dicEleBar.Count = 0 Then Return
        Dim eleArr As Element() = Nothing
        ' Keeps only the selected hosts that own at least one bar, growing eleArr by one slot per
        ' match and preserving earlier entries.
        For Each ele As Element In eles
            If dicEleBar.ContainsKey(ele.Id.ToString) Then
                If eleArr Is Nothing Then
                    ReDim eleArr(0)
                Else
                    ReDim Preserve eleArr(eleArr.Length)
                End If
                eleArr(eleArr.Length - 1) = ele
            End If
        Next
        If eleArr Is Nothing OrElse eleArr.Length = 0 Then Return
        Dim steelModuleDbList As List(Of SteelModuleDb) = New List(Of SteelModuleDb)
        Dim steelModuleDb As SteelModuleDb = Nothing

        For Each ele As Element In eleArr
            ' A host with no resolvable level or an empty category name is skipped, and the
            ' per-host fields keep the previous host's values until overwritten.
            levelEle = RevitLib.RevitFloorClass.GetElemFloorLevel(doc, ele, levels)
            If levelEle Is Nothing Then
                Continue For
            End If
            className = RevitLib.RevitDBOClass.GetProperValue(ele, doc, ComponentIdentifyInfo.ProNameOfCategory)
            If className Is Nothing OrElse className.Length <= 0 Then
                Continue For
            End If
            ' cal is passed to both builders for the connection rule lookup and to initialise each
            ' record's calculation.
            Dim cal = RebarEngine.PubModule.CalDoc.CreateCalBase2(ele.Id.IntegerValue)
            hzName = GjResultUtility.GetResultHzName(className, cal.ProperPro)
            zhujie = ele.Name.Replace(ComponentNameIdentifyInfo.NameSign_1, "")
            location = RebarFunc.GraphyLocationClass.GetComponentLocation(doc, ele)
            Dim cols As Collection = dicEleBar(ele.Id.ToString)
            ' Collection indexes start at 1; the runtime type of each item decides which builder
            ' handles it.
            For i As Integer = 1 To cols.Count
                Dim obj As Object = cols.Item(i)
                If TypeOf obj Is Rebar Then
                    steelModuleDb = SetSteelModule(cal, DirectCast(obj, Rebar), className)
                Else
                    steelModuleDb = SetSteelModule1(cal, DirectCast(obj, RebarInSystem), className)
                End If
                ' A builder returns Nothing for a bar without a shape or with an unrecognised
                ' distribution value, and such bars are left out.
                If steelModuleDb IsNot Nothing Then
                    steelModuleDbList.Add(steelModuleDb)
                End If
            Next
        Next
        If steelModuleDbList Is Nothing OrElse steelModuleDbList.Count <= 0 Then
            Return
        End If
        ' Reached only when at least one record was built; bitmap shapes are saved before the
        ' records are merged and saved.
        RebarProperUtility.SaveRebarBitMapShapeCol()
        GjResultUtility.MergeSaveSteelModuleDbs(steelModuleDbList, True)
    End Sub

    ''' <summary>
    ''' Builds one record from a standalone Rebar: reads its size, category, count, distribution
    ''' text, label and spacing from bar and type parameters, then delegates to CreateSteelModule.
    ''' </summary>
    Private Function SetSteelModule(ByVal cEle As CalBase, ByVal bar As Rebar, ByVal classType As String) As SteelModuleDb
        Dim shape = DirectCast(doc.GetElement(RevitLib.RevitVersionClass.RebarShapeId(bar)), RebarShape)
        If shape Is Nothing Then
            Return Nothing
        End If
        ' The parameter's value string, with NameSign_14 removed, must be numeric, because CInt
        ' throws on anything else and ends the whole extraction.
        Dim th As Integer = CInt(doc.GetElement(bar.Id).Parameter(CType(-1017000, BuiltInParameter)).AsValueString().Replace(ComponentNameIdentifyInfo.NameSign_14, ""))
        Dim barType As RebarBarType = doc.GetElement(bar.GetTypeId)
        Dim typename As String = barType.Parameter(CType(-1002107, BuiltInParameter)).AsValueString
        Dim gjxxStr As String = doc.GetElement(bar.Id).Parameter(CType(-1002050, BuiltInParameter)).AsValueString.Replace(ComponentNameIdentifyInfo.NameSign_1, "")
        '钢筋的类别
        Dim str1 As String() = typename.Split(New Char() {"-"c})
        Dim lb As String = ""
        If str1.Length = 1 Then
            str1 = CType(barType, Element).Name.Split(New Char() {" "c})
        End If
        ' When the split yields only one part, the index error is swallowed and lb stays empty,
        ' which sends control to the fallback below.
        Try
            lb = customPara.GetLbByGJType(str1(1).Trim(" "c))
        Catch ex As Exception
        End Try
        ' Fallback category: NameSign_23 when the type parameter reads "斜", otherwise NameSign_22.
        If String.IsNullOrWhiteSpace(lb) Then
            Dim str As String = doc.GetElement(bar.GetTypeId).Parameter(CType(-1018274, BuiltInParameter)).AsValueString
            If str.Equals("斜") Then
                lb = ComponentNameIdentifyInfo.NameSign_23
            Else
                lb = ComponentNameIdentifyInfo.NameSign_22
            End If
        End If
        If lb.Length = 0 Then Return Nothing
        '钢筋数量
        Dim count As Integer = bar.NumberOfBarPositions
        Dim gjType As String = customPara.GetGJTypeValueByDJ(lb)
        Dim djType As String = RebarProperUtility.GetTypeNameDJ(classType)
        ' The connection rule is looked up from the host's category-derived type, the category's
        ' mapped value and the parsed size.
        Dim djFs As String = cEle.GetDJFS(djType, gjType, CDbl(th))

        Dim gjDisType As String = doc.GetElement(bar.Id).Parameter(CType(-1017011, BuiltInParameter)).AsValueString
        Dim gjxx As String = ""
        ' The distribution value picks the label format. With count 5, lb "A", th 12 and spacing
        ' "200", the four branches give "5A12", "A12", "A12" & NameSign_4 & "200", and "5A12" &
        ' NameSign_4 & "200". Any other distribution value discards the bar.
        If gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_25) OrElse gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_26) Then
            gjxx = (count.ToString & lb) & th.ToString
        ElseIf gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_27) Then
            gjxx = lb & th.ToString
        ElseIf gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_28) Then
            Dim dis As String = doc.GetElement(bar.Id).Parameter(CType(-1017013, BuiltInParameter)).AsValueString.Replace(ComponentNameIdentifyInfo.NameSign_14, "")
            gjxx = (lb & th.ToString) & ComponentNameIdentifyInfo.NameSign_4 & dis
        ElseIf gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_29) Then
            Dim dis As String = doc.GetElement(bar.Id).Parameter(CType(-1017013, BuiltInParameter)).AsValueString.Replace(ComponentNameIdentifyInfo.NameSign_14, "")
            gjxx = (count.ToString & lb & th.ToString) & ComponentNameIdentifyInfo.NameSign_4 & dis
        Else
            Return Nothing
        End If
        ' The label comes from a string parameter; when it is empty, the earlier value string with
        ' NameSign_1 removed is used.
        Dim th_name As String = doc.GetElement(bar.Id).Parameter(CType(-1010106, BuiltInParameter)).AsString
        If th_name Is Nothing OrElse th_name.Length = 0 Then
            th_name = gjxxStr
        End If
        ' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres, rounded to one
        ' decimal; 0.6562 ft gives 200.0. When this is zero, another length is divided by the bar
        ' count instead, so 1000.0 over 5 bars gives 200.0.
        Dim zj As Double = Math.Round(doc.GetElement(bar.Id).Parameter(CType(-1017016, BuiltInParameter)).AsDouble * 304.8, 1)
        If zj = 0 Then
            Dim zd As Double = Math.Round(doc.GetElement(bar.Id).Parameter(CType(-1017005, BuiltInParameter)).AsDouble * 304.8, 1)
            zj = Math.Round(zd / count, 1)
        End If
        Dim jsj As String = CStr(zj)
        Dim gszj As String = ComponentNameIdentifyInfo.NameSign_3
        Dim jtgs As Integer = 0

        '得到对应的图形
        Dim bitmapId As Integer = RebarBitmapShapeUtility.GetBitmapIdOfTheGraphy(doc, bar)
        ' Arguments are positional: th_name fills the th parameter, the parsed size th fills zj,
        ' and count fills gs.
        Return CreateSteelModule(bar.Id.IntegerValue, bitmapId, th_name, gjxx, th, lb, count, jsj, gszj, jtgs, cEle, levelEle, hzName, className, djType, djFs, location)
    End Function

    ''' <summary>
    ''' Same steps as SetSteelModule for a RebarInSystem. The shape id comes straight from the bar,
    ''' and the bar type is read through doc.GetElement without a cast.
    ''' </summary>
    Private Function SetSteelModule1(ByVal cEle As CalBase, ByVal bar As RebarInSystem, ByVal classType As String) As SteelModuleDb
        Dim shape = DirectCast(doc.GetElement(bar.RebarShapeId), RebarShape)
        If shape Is Nothing Then
            Return Nothing
        End If
        Dim th As Integer = CInt(doc.GetElement(bar.Id).Parameter(CType(-1017000, BuiltInParameter)).AsValueString().Replace(ComponentNameIdentifyInfo.NameSign_14, ""))
        Dim gjxxStr As String = doc.GetElement(bar.Id).Parameter(CType(-1002050, BuiltInParameter)).AsValueString.Replace(ComponentNameIdentifyInfo.NameSign_1, "")

        Dim typename As String = doc.GetElement(bar.GetTypeId).Parameter(CType(-1002107, BuiltInParameter)).AsValueString
        '钢筋的类别
        Dim str1 As String() = typename.Split(New Char() {"-"c})
        Dim lb As String = ""
        If str1.Length = 1 Then
            str1 = doc.GetElement(bar.GetTypeId).Name.Split(New Char() {" "c})
        End If
        Try
            lb = customPara.GetLbByGJType(str1(1).Trim(" "c))
        Catch ex As Exception
        End Try
        If String.IsNullOrWhiteSpace(lb) Then
            Dim str As String = doc.GetElement(bar.GetTypeId).Parameter(CType(-1018274, BuiltInParameter)).AsValueString
            If str.Equals("斜") Then
                lb = ComponentNameIdentifyInfo.NameSign_23
            Else
                lb = ComponentNameIdentifyInfo.NameSign_22
            End If
        End If
        If lb.Length = 0 Then Return Nothing
        '钢筋数量
        Dim count As Integer = bar.NumberOfBarPositions
        Dim gjType As String = customPara.GetGJTypeValueByDJ(lb)
        Dim djType As String = RebarProperUtility.GetTypeNameDJ(classType)
        Dim djFs As String = cEle.GetDJFS(djType, gjType, CDbl(th))

        ' Distribution formats and the discard rule match SetSteelModule exactly, so a change to
        ' one builder has to be repeated here.
        Dim gjDisType As String = doc.GetElement(bar.Id).Parameter(CType(-1017011, BuiltInParameter)).AsValueString
        Dim gjxx As String = ""
        If gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_25) OrElse gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_26) Then
            gjxx = (count.ToString & lb) & th.ToString
        ElseIf gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_27) Then
            gjxx = lb & th.ToString
        ElseIf gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_28) Then
            Dim dis As String = doc.GetElement(bar.Id).Parameter(CType(-1017013, BuiltInParameter)).AsValueString.Replace(ComponentNameIdentifyInfo.NameSign_14, "")
            gjxx = (lb & th.ToString) & ComponentNameIdentifyInfo.NameSign_4 & dis
        ElseIf gjDisType.Equals(ComponentNameIdentifyInfo.NameSign_29) Then
            Dim dis As String = doc.GetElement(bar.Id).Parameter(CType(-1017013, BuiltInParameter)).AsValueString.Replace(ComponentNameIdentifyInfo.NameSign_14, "")
            gjxx = (count.ToString & lb & th.ToString) & ComponentNameIdentifyInfo.NameSign_4 & dis
        Else
            Return Nothing
        End If
        Dim th_name As String = doc.GetElement(bar.Id).Parameter(CType(-1010106, BuiltInParameter)).AsString
        If th_name Is Nothing OrElse th_name.Length = 0 Then
            th_name = gjxxStr
        End If
        Dim zj As Double = Math.Round(doc.GetElement(bar.Id).Parameter(CType(-1017016, BuiltInParameter)).AsDouble * 304.8, 1)
        If zj = 0 Then
            Dim zd As Double = Math.Round(doc.GetElement(bar.Id).Parameter(CType(-1017005, BuiltInParameter)).AsDouble * 304.8, 1)
            zj = Math.Round(zd / count, 1)
        End If
        Dim jsj As String = CStr(zj)
        Dim gszj As String = ComponentNameIdentifyInfo.NameSign_3
        Dim jtgs As Integer = 0

        '得到对应的图形

        Dim bitmapId As Integer = RebarBitmapShapeUtility.GetBitmapIdOfTheGraphy(doc, bar)
        Return CreateSteelModule(bar.Id.IntegerValue, bitmapId, th_name, gjxx, th, lb, count, jsj, gszj, jtgs, cEle, levelEle, hzName, className, djType, djFs, location)
    End Function

    ''' <summary>
    ''' Fills a SteelModuleDb from the builder values and from the per-host fields zhujie and
    ''' className. It then runs InitCalcModule with the host's calculation settings, followed by
    ''' ReCalcLengthAndWeight, so the record leaves here with computed length and weight.
    ''' </summary>
    Private Function CreateSteelModule(ByVal rebarId As Integer, ByVal thId As Integer, ByVal th As String, ByVal gjxx As String, ByVal zj As Double, ByVal lb As String, ByVal gs As Integer, ByVal jsj As String, ByVal gszj As String, ByVal jtgs As Integer, ByVal cEle As CalBase, ByVal level As Element, ByVal hzName As String, ByVal delMark As String, ByVal djType As String, ByVal djfs As String, ByVal location As String) As SteelModuleDb
        Dim module1 As New SteelModuleDb
        ' Th receives the label string; the numeric size arrives as zj and is stored as text in
        ' Zj.
        module1.Th = th.Replace(ComponentNameIdentifyInfo.NameSign_1, "")
        module1.Gh = gjxx
        module1.ThId = thId
        module1.Gs = gs
        module1.Lb = lb
        module1.Zj = CStr(zj)
        module1.Jsj = jsj
        module1.Gszj = gszj
        module1.Jtgs = jtgs
        module1.Zhujie = zhujie.Replace(ComponentNameIdentifyInfo.NameSign_1, "")
        module1.Note = 2
        module1.RebarIdStr = CStr(rebarId)
        module1.Fid = cEle.Id
        ' Type holds the floor name that CalDoc.LevelMgr resolves from the host's level id.
        module1.Type = RebarEngine.PubModule.CalDoc.LevelMgr.GetFloorName(level.Id.IntegerValue)
        module1.Name = hzName
        ' DelMark is derived from the className field; the delMark argument is not read here.
        module1.DelMark = DefineCatalogueOfBatchArrange.GetNeedArrangeComponentNameParent(className)
        module1.DjTypeName = djType
        module1.Djfs = djfs
        module1.Location = location
        ' Initialisation must come before ReCalcLengthAndWeight, which uses the host's Kzdj, Tqd
        ' and JTBFL values together with customPara.
        module1.InitCalcModule(cEle, cEle.Kzdj, cEle.Tqd, cEle.JTBFL, customPara)
        module1.ReCalcLengthAndWeight()
        Return module1
    End Function
End Class
