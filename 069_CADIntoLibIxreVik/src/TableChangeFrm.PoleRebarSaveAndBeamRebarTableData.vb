' The pole part turns a column's rebar notation into bar counts per side and matches those counts
' against stored stirrup layouts. It then writes the chosen layout id, or clears the old one, to
' the database. SaveData drives it for each instance: it refreshes the property collection, then
' runs InsChange, then Save. The beam part holds one table row's values. The Floor and Kind
' setters rebuild the Puids and ProperInfoList lists through GetElem and then save each instance.
' Both lists are paired by index, so each id at position i uses the collection at position i.
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports CadLib
Imports DevExpress.Utils
Imports FuncIxreVik
Imports prjXmlImg
Imports RebarEngine
Imports RegexLib
Imports RevitLibIxreVik
Imports SqlDbOperating
Imports Utility
Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace, IModelChangeUpdata


    Partial Public Class PoleRebarTableDataClass

        ''' <summary>
        ''' Picks a stirrup layout id (GJZS) for one column instance. It first tries the id already
        ''' in ProperInfoCol, then the default layouts for this section shape and _typeSteel.
        ''' Returns False only when Elem is missing, no defaults load, or a non-rectangular section
        ''' finds no match.
        ''' </summary>
        Public Function InsChange(Insid As Integer, ProperInfoCol As Collection) As Boolean
            If Elem Is Nothing Then Return False

                '处理柱，梁实例
                '主筋，角筋，柱B边筋，柱H边筋， 查找默认根数，是否符合，不符合的话删除所有实例中筋
                Dim zj As String = _zXSteel '1
                Dim jj As String = _angleSteel '2
                Dim bgj As String = _bCentralTendon '3
                Dim hgj As String = _hCentralTendon '4

                Dim oType As String = "柱"
                '首先获取矩形 圆形
                Dim cg As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetPoleBottomAreaGraphy(m_doc, m_doc.Application, Elem)
            ' jmxxlx is compared with "矩形" below; only that value gets the even four-side split
            ' and the delete-on-no-match path.
            Dim jmxxlx = GraphicsMathLib.SameGraphyClass.GetJMType(cg) '矩形 圆形
            Dim zjzs As Integer = 0
            Dim bjx As Integer = 0
            Dim bjc As Integer = 0
            Dim bjs As Integer = 0
            Dim bjzs As Integer = 0
            ' Main-bar notation with a "+" gives more than one part and leaves the counts at zero
            ' here; only a single-part value is parsed.
            If zj <> "" Then
                Dim arr = zj.Split("+"c)
                If arr.Length = 0 Then Throw New Exception("主筋不能为空！")
                If arr.Length = 1 Then
                    Dim value As Dictionary(Of String, String) = RegexClass.GetRebarParam(zj)
                    Dim zjzsJF As Integer = CInt(value("GS"))
                    ' Rectangle example with GS=14: zjzs=4, zyzs=10, bzs=2, ys=2. Then bjc=3,
                    ' bjx=3, bjs=2, bjzs=2, so the total is 4+6+4=14.
                    If jmxxlx = "矩形" AndAlso zjzsJF > 0 Then
                        zjzs = 4
                        Dim zyzs = zjzsJF - 4
                        Dim bzs = CInt(Math.Floor(zyzs / 4))
                        Dim ys = zyzs Mod 4
                        bjx = bzs
                        bjc = bzs
                        bjs = bzs
                        bjzs = bzs
                        ' The remainder bars go to bjc first, then bjx, then bjzs; bjs never
                        ' receives an extra bar.
                        For r As Integer = 0 To ys - 1
                            If r = 0 Then
                                bjc += 1
                            ElseIf r = 1 Then
                                bjx += 1
                            ElseIf r = 2 Then
                                bjzs += 1
                            End If
                        Next
                    Else
                        ' A plain number such as "8" is used directly as zjzs. Any other value for
                        ' a non-rectangle, or a zero count, takes GS from the parsed notation.
                        If IsNumeric(zj) Then
                            zjzs = CInt(zj)
                        Else
                            Dim dic_zjzs As Dictionary(Of String, String) = RegexClass.GetRebarParam(zj)
                            zjzs = CInt(dic_zjzs("GS"))

                        End If
                    End If

                End If
            End If

            ' Corner and side notation overrides anything derived from the main-bar string. Each
            ' of the next three blocks reads the same four strings, so their order does not change
            ' the result.
            If jj <> "" Then
                Dim dic_ZJZS As Dictionary(Of String, String) = RegexClass.GetRebarParam(jj)
                zjzs = CInt(dic_ZJZS("GS"))
                ' A side string that parses to an empty dictionary leaves that side's counts as
                ' they were.
                dic_ZJZS = RegexClass.GetRebarParam(bgj)
                If dic_ZJZS.Count > 0 Then
                    bjx = CInt(dic_ZJZS("GS"))
                    bjc = bjx
                End If
                dic_ZJZS = RegexClass.GetRebarParam(hgj)
                If dic_ZJZS.Count > 0 Then
                    bjs = CInt(dic_ZJZS("GS"))
                    bjzs = bjs
                End If
            End If

            ' bjx and bjc always come from the same B-side count, because both faces on that side
            ' carry the same number of bars.
            If bgj <> "" Then
                Dim dic_BJZS As Dictionary(Of String, String) = RegexClass.GetRebarParam(bgj)
                bjx = CInt(dic_BJZS("GS"))
                bjc = bjx
                dic_BJZS = RegexClass.GetRebarParam(hgj)
                If dic_BJZS.Count > 0 Then
                    bjs = CInt(dic_BJZS("GS"))
                    bjzs = bjs
                End If
                dic_BJZS = RegexClass.GetRebarParam(jj)
                If dic_BJZS.Count > 0 Then
                    zjzs = CInt(dic_BJZS("GS"))
                End If
            End If
            ' The H-side count fills both bjs and bjzs, mirroring the B-side block above.
            If hgj <> "" Then

                Dim dic_HJZS As Dictionary(Of String, String) = RegexClass.GetRebarParam(hgj)
                bjs = CInt(dic_HJZS("GS"))
                bjzs = bjs

                dic_HJZS = RegexClass.GetRebarParam(bgj)
                If dic_HJZS.Count > 0 Then
                    bjx = CInt(dic_HJZS("GS"))
                    bjc = bjx
                End If
                dic_HJZS = RegexClass.GetRebarParam(jj)
                If dic_HJZS.Count > 0 Then
                    zjzs = CInt(dic_HJZS("GS"))
                End If
            End If
            ' xds sums the two B-side faces and yds the two H-side faces. With the 14-bar example,
            ' xds=6 and yds=4.
            Dim xds As Integer = bjx + bjc
            Dim yds As Integer = bjs + bjzs
            Dim xmlGjzsValue As Integer = 0
            Dim gjzsValue As String = ""
            '通过牵引自动匹配岖角框图生成
            If ProperInfoCol.Contains("GJZS") Then
                gjzsValue = ProperInfoCol("GJZS").ToString
            End If
            ' Only a positive numeric GJZS already stored on the instance is tried first. SaveData
            ' puts the current GjzsId there before calling this method.
            If Not String.IsNullOrWhiteSpace(gjzsValue) AndAlso IsNumeric(gjzsValue) AndAlso CDbl(gjzsValue) > 0 Then
                Dim gjzsid As Integer = CInt(gjzsValue)
                Dim zs As Integer = LimbBaseClass.Load_gj_gjzs_default_cj_count(gjzsid)
                Dim allzs As Integer = zjzs + yds + xds
                ' A layout is accepted only if its default bar count equals zjzs+xds+yds and the
                ' graph check also passes.
                If zs = allzs Then
                    Dim issame As Boolean = RebarDbUtility.Judge_pole_gjzs_limbGraphy(gjzsid, cg, jmxxlx, zjzs, xds, yds)
                    If issame Then
                        xmlGjzsValue = gjzsid
                    End If
                End If
                ' Once the stored id is confirmed, it is saved and the default search is skipped.
                If xmlGjzsValue > 0 Then
                    UpdateGjzsValue(Insid, "GJZS", xmlGjzsValue.ToString, ProperInfoCol)

                    Return True
                End If
            End If

            ' Default layouts are looked up by a key of the section shape, "-" and _typeSteel,
            ' filtered to columns ("柱").
            Dim dtpt As DataSet = RebarEngine.LimbBaseClass.Load_gj_gjzs_default_info(jmxxlx & "-" & _typeSteel, oType)
            If dtpt Is Nothing Then
                _typeSteel = "0"
                Return False
            End If
            ' The first row whose count and shape both match wins; later rows are not checked.
            For Each r As System.Data.DataRow In dtpt.Tables(0).Rows
                Dim gjzs As Integer = CInt(r("id"))
                Dim zs As Integer = LimbBaseClass.Load_gj_gjzs_default_cj_count(gjzs)
                Dim allzs As Integer = zjzs + yds + xds
                If zs <> allzs Then
                    Continue For
                End If
                Dim issame As Boolean = RebarDbUtility.Judge_pole_gjzs_limbGraphy(gjzs, cg, jmxxlx, zjzs, xds, yds)
                If issame Then
                    xmlGjzsValue = gjzs
                    Exit For
                End If
            Next
            ' Non-rectangular sections with no match reset _typeSteel to "0" and leave the
            ' database untouched.
            If jmxxlx <> "矩形" Then
                If xmlGjzsValue = 0 Then
                    _typeSteel = "0"
                    Return False
                End If
            End If
            If xmlGjzsValue > 0 Then
                UpdateGjzsValue(Insid, "GJZS", xmlGjzsValue.ToString, ProperInfoCol)
            End If
            ' For a rectangle with no match, only rows with isEdit=0 are deleted, so manually
            ' edited layout rows remain. GJZS and HXQZS are then both zeroed.
            If xmlGjzsValue = 0 Then
                Dim sql = "delete from gj_ins_gjzs_cjinfo where pid='" & Insid & "' and isEdit=0"
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                sql = "delete from gj_ins_gjzs_gjinfo where pid='" & Insid & "' and isEdit=0"
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Insid, "GJZS", 0)
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Insid, "HXQZS", 0)
                ' xmlGjzsValue is 0 here, so _typeSteel becomes "0".
                _typeSteel = xmlGjzsValue.ToString
            End If
            Return True
        End Function
        ''' <summary>
        ''' Writes the same layout id to the given key and to HXQZS. It then saves the instance
        ''' twice: first with ISHXQZS=1 and isGjzs False, then with ISHXQZS=0 and isGjzs True.
        ''' </summary>
        Public Sub UpdateGjzsValue(pubid As Integer, keyValue As String, value As String, ProperInfoCol As Collection)
            UpdateIns_cpt_item_rebar_propertyValue(pubid, keyValue, value)
            UpdateIns_cpt_item_rebar_propertyValue(pubid, "HXQZS", value)
            SaveIns(pubid, CInt(value), True, 1, Elem, False, ProperInfoCol)
            SaveIns(pubid, CInt(value), True, 0, Elem, True, ProperInfoCol)
        End Sub
        Public Sub UpdateIns_cpt_item_rebar_propertyValue(id As Integer, key As String, value As String)
            RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(id, key, value)
        End Sub
        ''' <summary>
        ''' Persists the edited strings for one instance. Each value is written only if it is empty
        ''' or passes its RegexClass pattern; invalid text leaves the stored value unchanged.
        ''' </summary>
        Public Sub Save(Pid As Integer)
            '主筋，角筋，柱B边筋，柱H边筋
            Dim c As Integer = 0
            ' c counts how many of the corner, B-side and H-side strings are valid. It decides
            ' below whether the main-bar string is kept.
            If RegexClass.Verify("角筋1", AngleSteel) Then
                UpdateIns_cpt_item_rebar_propertyValue(Pid, "Link1_jj", AngleSteel)
                c = c + 1
            End If
            If RegexClass.Verify("角筋1", BCentralTendon) Then
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "Link1_bcgj", BCentralTendon)
                c = c + 1
            End If
            If RegexClass.Verify("角筋1", HCentralTendon) Then
                UpdateIns_cpt_item_rebar_propertyValue(Pid, "Link1_hcgj", HCentralTendon)
                c = c + 1
            End If
            If String.IsNullOrEmpty(Hooping) OrElse RegexClass.Verify("箍筋", Hooping) Then
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "gj", Hooping)
            End If
            ' gjzs and hxqzs are written only when TypeSteel looks like "4*4" and a layout id
            ' exists.
            If regexZS.IsMatch(TypeSteel) AndAlso GjzsId <> 0 Then
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "gjzs", GjzsId.ToString)
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "hxqzs", GjzsId.ToString)
            End If
            If String.IsNullOrEmpty(KernelStrrl) OrElse RegexClass.Verify("核心区箍筋", KernelStrrl) Then
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "hxqpj", KernelStrrl)
            End If
            ' A valid Hxqzs overwrites the hxqzs value written from GjzsId just above.
            If regexZS.IsMatch(Hxqzs) Then

                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "hxqzs", Hxqzs)
            End If
            ' Main-bar and split corner/side notations are stored exclusively. Any valid split
            ' value clears Link1_zxgj; otherwise the main-bar string is written.
            If c = 0 Then
                If String.IsNullOrEmpty(ZXSteel) OrElse RegexClass.Verify("角筋1", ZXSteel) Then
                    RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "Link1_zxgj", ZXSteel)

                End If

            Else
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "Link1_zxgj", "")
            End If
        End Sub
        ''' <summary>
        ''' Builds the calculation base from the given element and lets PolegjzsClass store the
        ''' layout gjId for instance pubid. ISHXQZS and isGjzs select which variant is saved.
        ''' </summary>
        Public Sub SaveIns(pubid As Integer, gjId As Integer, isPrj As Boolean, ISHXQZS As Integer, ele As Element, isGjzs As Boolean, ProperInfoCol As Collection)
            Dim s = RevitLibIxreVik.RevitFloorClass.GetElemFloorLevel(m_doc, ele)
            Dim calBase = PublicMethod.ElemTurnCalBase(ele)
            Dim polegjzs As New RebarFunc.PolegjzsClass
            polegjzs.Init(calBase, isPrj, ISHXQZS, ProperInfoCol)
            polegjzs.SaveIns(gjId, pubid, isGjzs, isPrj)
        End Sub
        ''' <summary>
        ''' A VB Collection cannot update a value in place. Each known key is therefore removed and
        ''' re-added with the current field value; keys not already present are not added.
        ''' </summary>
        Public Sub SaveData()
            If Puids IsNot Nothing Then
                For index As Integer = 0 To Puids.Count - 1
                    Dim id As Integer = Puids(index)
                    Dim proper As Collection = ProperInfoList(index)
                    If proper.Contains("Link1_jj") Then
                        proper.Remove("Link1_jj")
                        proper.Add(AngleSteel, "Link1_jj")
                    End If
                    If proper.Contains("Link1_bcgj") Then
                        proper.Remove("Link1_bcgj")
                        proper.Add(BCentralTendon, "Link1_bcgj")
                    End If
                    If proper.Contains("Link1_hcgj") Then
                        proper.Remove("Link1_hcgj")
                        proper.Add(HCentralTendon, "Link1_hcgj")
                    End If
                    If proper.Contains("Link1_zxgj") Then
                        proper.Remove("Link1_zxgj")
                        proper.Add(ZXSteel, "Link1_zxgj")
                    End If
                    ' GJZS and HXQZS both receive GjzsId, so InsChange tries that id before
                    ' searching defaults.
                    If proper.Contains("GJZS") Then
                        proper.Remove("GJZS")
                        proper.Add(GjzsId, "GJZS")
                    End If
                    If proper.Contains("HXQZS") Then
                        proper.Remove("HXQZS")
                        proper.Add(GjzsId, "HXQZS")
                    End If
                    ' InsChange runs before Save, so a layout it writes can still be overwritten
                    ' by Save's gjzs/hxqzs writes. The Boolean result is ignored.
                    InsChange(id, proper)
                    Save(id)
                Next
            End If
            ' The caption is refreshed even when Puids is Nothing.
            SetGroupCaption()
        End Sub
    End Class
    Partial Public Class BeamRebarTableDataClass
        Private m_doc As Document
        Public RebarCorrectList As New List(Of String)
        ''' <summary>
        ''' Flag for whether the row is a centralized annotation, per its comment.
        ''' </summary>
        Public IsCF As Boolean = False '是否是集中标注
        Private _tagId As String
        Public Elem As Element
        Public Puids As New List(Of Integer)
        Public ProperInfoList As New List(Of Collection)
        Property TagId As String
            Get
                Return _tagId
            End Get
            Set(value As String)
                _tagId = value
            End Set
        End Property
        ''' <summary>
        ''' Loads one beam row. With no source data, only the caption is set.
        ''' </summary>
        Public Sub New(m_doc As Document, RebarTableData As RebarTableDataClass)
            Me.m_doc = m_doc
            If RebarTableData Is Nothing Then Call SetGroupCaption() : Return
            LevelStr = RebarTableData.Level
            _rSize = RebarTableData.Size
            ' Size separators are unified to a lowercase x, for example "300×600" or "300*600"
            ' becomes "300x600".
            If Not String.IsNullOrEmpty(_rSize) Then _rSize = _rSize.Replace("X", "x").Replace("×", "x").Replace("*", "x")
            ' _number is set through the field before Floor is assigned. The Floor setter then
            ' resolves Kind, the element and instance ids using this number.
            _number = RebarTableData.Name
            Floor = RebarTableData.Floors
            ' Each Verify call gets the value, the pattern name and a label. The first two use the
            ' same text; the lateral bars and tie bars use a different pattern and label.
            _UpperSteel = Verify(RebarTableData.UpperSteel, "上部通长筋", "上部通长筋")
            _LowerSteel = Verify(RebarTableData.LowerSteel, "下部通长筋", "下部通长筋")
            _LateralSteel = Verify(RebarTableData.LateralSteel, "腰筋", "侧面筋(总配筋值)")
            _StretchingSteel = Verify(RebarTableData.StretchingSteel, "箍筋", "拉筋")
            ' Stirrup text such as "A8@100/200(4)" gives _hooping "A8@100/200" and TypeSteel "4".
            ' Closing parentheses of either width are removed.
            If RebarTableData.Hooping.Contains("(") Then
                _hooping = Verify(RebarTableData.Hooping.Split("("c)(0), "箍筋", "箍筋")
                TypeSteel = RebarTableData.Hooping.Split("("c)(1).Replace(")", "").Replace("）", "")
            ElseIf RebarTableData.Hooping.Contains("（") Then
                _hooping = Verify(RebarTableData.Hooping.Split("（"c)(0), "箍筋", "箍筋")
                TypeSteel = RebarTableData.Hooping.Split("（"c)(1).Replace(")", "").Replace("）", "")
            Else
                ' Without parentheses, TypeSteel comes from its own column. An empty value leaves
                ' _typeSteel as "0", which means no layout.
                If RebarTableData.TypeSteel <> "" Then
                    TypeSteel = RebarTableData.TypeSteel
                Else
                    _typeSteel = "0"
                End If
                _hooping = Verify(RebarTableData.Hooping, "箍筋", "箍筋")
            End If
            Call SetGroupCaption()
            Call SaveData()
        End Sub
        Public _levelStr As String = ""
        Public Property LevelStr As String
            Get
                Return _levelStr
            End Get
            Set(value As String)
                _levelStr = value
            End Set
        End Property
        '编号
        Public _number As String = ""
        Private _groupCaption As String
        ''' <summary>
        ''' Matches any one of \ : { } [ ] | ; &lt; &gt; ? ` ~ anywhere in the text. Inside the
        ''' brackets, | is a literal character.
        ''' </summary>
        Private regexChar As New Regex("[\\|\:|\{|\}|\[|\]|\||\;|\<|\>|\?|\`|\~]")
        Public Property Number As String
            Get
                Return _number
            End Get
            Set(value As String)
                ' A rejected name keeps the previous _number. The message box appears only when
                ' isMesg is set.
                If regexChar.IsMatch(value) Then
                    If isMesg Then
                        MsgBox("名称不能包含下列任一字符：" & vbCrLf & " \ : { } [ ] | ; < > ? ` ~" & vbCrLf & "也不能包含任何不可打印的字符。", vbOKOnly, "提示")
                    End If
                    Exit Property
                End If

                ' A non-empty kind found for the new number goes through the Kind setter, which
                ' rebuilds and saves the instance lists.
                _number = value
                Dim s As String = GetKind()
                If Not String.IsNullOrEmpty(s) Then
                    Kind = s
                End If
            End Set
        End Property
        ''' <summary>
        ''' Returns the Name of the type element that GetContainsTypeIds finds for _number, or "" if
        ''' it finds none. The lookup does not depend on the floor, so it only requires that some
        ''' listed floor number exists in floorlist.
        ''' </summary>
        Private Function GetKind() As String
            If String.IsNullOrEmpty(_floors) Then Return ""
            Dim kindName = ""
            Dim fStr = newRegx.Replace(_floors, "")
            Dim fCol = fStr.Split(","c)
            For Each f In fCol
                ' Floor entries that are not numbers after newRegx cleanup are skipped.
                If Not IsNumeric(f) Then Continue For
                Dim fId As Integer = CInt(f)
                Dim floorObj As FloorDefinition = Nothing
                For Each ff As FloorDefinition In floorlist
                    If ff.Number <> fId.ToString Then Continue For
                    floorObj = ff
                    Exit For
                Next
                If floorObj Is Nothing Then Continue For
                Dim floorId As String = floorObj.mElementId.IntegerValue.ToString
                ' -1 means no type matched; the loop then tries the next floor entry, which gives
                ' the same result.
                Dim level As Integer = GetContainsTypeIds(CPTProTypeCol, _number)
                If level <> -1 Then
                    kindName = m_doc.GetElement(New ElementId(level)).Name
                    Exit For
                End If
            Next
            Return kindName
        End Function
        '所属楼层
        Private _floors As String
        ''' <summary>
        ''' Setting floors clears both instance lists. They are refilled only when GetKind yields a
        ''' kind, and then only through the Kind setter.
        ''' </summary>
        Public Property Floor As String
            Get
                Return _floors
            End Get
            Set(value As String)
                _floors = value
                Puids.Clear()
                ProperInfoList.Clear()
                Dim k = GetKind()
                If Not String.IsNullOrEmpty(k) Then
                    Kind = k
                End If

                ' Saving is suppressed while the caption reports a duplicate floor selection.
                If Not GroupCaption = "所属楼层重复选择" Then
                    For index As Integer = 0 To Puids.Count - 1
                        Dim id As Integer = Puids(index)
                        Dim proper As Collection = ProperInfoList(index)
                        Save(id)
                    Next
                End If

            End Set
        End Property
        Public _kind As String
        '名称
        Public Property Kind As String
            Get
                Return _kind
            End Get
            Set(value As String)
                ' Clearing both lists together keeps the index pairing between Puids and
                ' ProperInfoList.
                _kind = value
                Puids.Clear()
                ProperInfoList.Clear()
                Dim isIn As Boolean = False
                ' When floors or kind are empty, Elem is left as it was and the lists stay empty.
                If Not String.IsNullOrEmpty(_floors) AndAlso Not String.IsNullOrEmpty(_kind) Then
                    For Each f As FamilySymbol In CPTProTypeCol
                        If f.Name = Kind Then
                            isIn = True
                            Elem = f
                            Exit For
                        End If
                    Next
                    ' A name with no matching FamilySymbol in CPTProTypeCol is discarded, so Kind
                    ' reads back as "".
                    If Not isIn Then
                        _kind = ""
                        Elem = Nothing
                    End If
                    If Elem IsNot Nothing Then
                        ' The floor text is cleaned with newRegx and has its spaces removed before
                        ' being split on commas, matching the parsing in GetKind.
                        Dim floorStr = newRegx.Replace(_floors.Trim, "")
                        floorStr = floorStr.Replace(" ", "")
                        Dim fList = floorStr.Split(","c).ToList
                        GetElem(fList)
                    End If
                End If

                If Not GroupCaption = "所属楼层重复选择" Then
                    For index As Integer = 0 To Puids.Count - 1
                        Dim id As Integer = Puids(index)
                        Dim proper As Collection = ProperInfoList(index)
                        Save(id)
                    Next
                End If

            End Set
        End Property
        ''' <summary>
        ''' Resolves Elem from _kind through GetContainsTypeIds, then fills the instance lists for
        ''' all listed floors. Returns False when floors or kind are empty or no element is found.
        ''' </summary>
        Private Function GetRevitIdsByName() As Boolean

            If String.IsNullOrEmpty(_floors) OrElse String.IsNullOrEmpty(_kind) Then Return False
            Dim floorStr = newRegx.Replace(_floors.Trim, "")
            floorStr = floorStr.Replace(" ", "")
            Dim fList = floorStr.Split(","c).ToList
            For Each f In fList
                Dim fNum As Integer = CInt(f)
                Dim floorObj As FloorDefinition = Nothing
                For Each ff As FloorDefinition In floorlist
                    If ff.Number <> fNum.ToString Then Continue For
                    floorObj = ff
                    Exit For
                Next
                If floorObj Is Nothing Then Continue For
                Dim floorId As String = floorObj.mElementId.IntegerValue.ToString
                Dim level As Integer = GetContainsTypeIds(CPTProTypeCol, _kind)
                If level <> -1 Then
                    Elem = m_doc.GetElement(New ElementId(level))
                    Exit For
                End If
            Next
            If Elem Is Nothing Then Return False
            GetElem(fList)
            Return True
        End Function
        ''' <summary>
        ''' Adds one instance id and one fresh property collection per numeric floor that exists in
        ''' floorlist, always in pairs. Entries that are not numbers or not in floorlist are
        ''' skipped.
        ''' </summary>
        Public Sub GetElem(floors As List(Of String))
            If Elem Is Nothing Then Return
            For Each item In floors
                If Not IsNumeric(item) Then Continue For
                Dim i As Integer = CInt(item)
                Dim floorObj As FloorDefinition = Nothing
                For Each ff As FloorDefinition In floorlist
                    If ff.Number <> i.ToString Then Continue For
                    floorObj = ff
                    Exit For
                Next
                If floorObj Is Nothing Then Continue For
                ' The instance id is found in two steps: the element's Revit id gives a pub id,
                ' and that pub id together with the floor's element id gives the instance id.
                Dim InsId As Integer = DBOperationClass.GetInsIdByRevitId(DBOperationClass.GetpubIdByRevitId(m_doc, Elem.Id.IntegerValue), floorObj.mElementId.IntegerValue)
                Puids.Add(InsId)
                ProperInfoList.Add(RebarFunc.RebarDbClass.GetNewProperCol(m_doc, Nothing, InsId, 0, floorObj.mElementId.IntegerValue))
            Next
        End Sub
        ''' <summary>
        ''' Anchored: the whole text must be a size such as "300x600" or "（300×600）", with optional
        ''' brackets of either width.
        ''' </summary>
        Private regexSize_ As New Regex("^([\(|\（]?\d+(x|X|×|\*)\d+[\)|\）]?)$")
        ''' <summary>
        ''' Unanchored version of the pattern above, which finds a size anywhere inside longer text.
        ''' </summary>
        Private regexSize As New Regex("[\(|\（]?\d+(x|X|×|\*)\d+[\)|\）]?")
        Public _rSize As String = ""
        Public _UpperSteel As String = ""
        Public _LowerSteel As String = ""
        Public _LateralSteel As String = ""
        Public _hooping As String = ""
        Public _StretchingSteel As String = ""
        ''' <summary>
        ''' "0" means no stirrup layout; the constructor and InsChange both reset to it.
        ''' </summary>
        Public _typeSteel As String = ""
        Private _gjzsId As Integer = 0
        Public zzNumberList As New List(Of Integer)
        ''' <summary>
        ''' Matches digit groups joined by "*", such as "4*4", anywhere in the text.
        ''' </summary>
        Private regexZS As New Regex("\d+(\*)\d+")
    End Class
End Class
