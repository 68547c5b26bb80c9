' Holds one row of the beam rebar table (section size, top and bottom through bars, side bars,
' stirrups, ties and stirrup leg type) and pushes each accepted edit to every instance in Puids,
' whose property collection sits at the same index in ProperInfoList. Each rebar setter uppercases
' the text, checks it with RegexClass.Verify, records failing fields in RebarCorrectList, and on
' success rewrites the collection key, calls Save and writes through SqlRebarData. The leg type
' drives GjzsId through GetZs and InsChange, which rebuild figure records via SaveIns. SaveData
' syncs everything, then GetCaption derives the status caption.
Imports System.Windows.Threading
Imports Autodesk.Revit.DB
Imports CADIntoLibIxreVik.PublicMethod
Imports CxFmRevitBase.CxFamilyDef
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Filtering
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports FuncIxreVik
Imports FuncIxreVik.BaseFormInterFace
Imports RebarEngine.Calculate
Imports RebarFunc
Imports RegexLib
Imports RegexLib.RegexClass
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports System.Linq
Imports System.Runtime.InteropServices.ComTypes
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Xml.Linq
Imports xmlRichXCad
Imports CADIntoLibIxreVik.TableChangeFrm
Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports ProjectXmlAndImge
Imports RebarEngine
Imports SqlDbOperating.SqlPublicModule
Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace
    Implements IModelChangeUpdata
    Partial Public Class BeamRebarTableDataClass


        '楼层
        '种类
        '上部钢筋
        '下部钢筋
        '腰筋
        '箍筋
        '拉筋
        '箍筋类型

        ''' <summary>
        ''' 获取包含配筋id
        ''' </summary>
        Private Function GetContainsTypeIds(mTypeCol As Collection, ByRef name As String) As Integer
            ' Picks a family type whose uppercased name contains the requested name, with the size
            ' part removed from both before comparing. Equal sizes, or a type without a size,
            ' return at once. A sized type when no size was asked for, or one whose size is the
            ' requested size with width and height swapped, is kept as a fallback; the last such
            ' type wins. Returns -1 when nothing qualifies.
            Dim checkName = name.ToUpper
            '只匹配一个字符
            Dim regex As Regex = New Regex("[A-Za-z0-9]")
            Dim regex_Z As Regex = New Regex("\d")
            Dim dic As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
            Dim Size As String = Nothing
            ' The size comes from the name first and only otherwise from RSize. X, × and * all
            ' become a lowercase x and brackets are dropped, so '300*600' and '(300×600)' both
            ' read '300x600'; stripping it leaves only the remaining text to be found in type
            ' names.
            If regexSize.IsMatch(checkName) Then
                '匹配 数字* 数字 * 数字    2020  3Z*3000  2000*3000*4000
                Size = regexSize.Match(checkName).Value
                Size = Size.Replace("X", "x").Replace("×", "x").Replace("*", "x").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "")
                '如果当前的名字已经包含了，需要减少匹配因素
                checkName = regexSize.Replace(checkName, "")
            ElseIf Not String.IsNullOrEmpty(RSize) AndAlso regexSize.IsMatch(RSize) Then
                ' A size taken from RSize leaves checkName whole, so the full name must still
                ' appear in the type name.
                Size = RSize
                Size = Size.Replace("X", "x").Replace("×", "x").Replace("*", "x").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "")
            End If
            Dim ymd As FamilySymbol = Nothing
            Dim ymdC As FamilySymbol = Nothing
            For Each Item As FamilySymbol In mTypeCol
                Dim tempName = Item.Name.ToUpper

                Dim tempSize As String = Nothing
                ' Type names get the same normalisation, so sizes written with different
                ' separators still compare equal.
                If regexSize.IsMatch(tempName) Then
                    tempSize = regexSize.Match(tempName).Value
                    tempSize = tempSize.Replace("X", "x").Replace("×", "x").Replace("*", "x").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "")
                    tempName = regexSize.Replace(tempName, "")
                Else

                    '20250315解决这里的类型名称不是尺寸的情况，出现的问题是CAD中设计是 传统平板钢筋 但是Revit中，类型却是通用钢筋混凝土-1010 宽度是1010
                    If Not RevitVersionClass.GetElemParameter(Item, "h") Is Nothing Then
                        ' Revit keeps lengths in feet, so multiplying by 304.8 gives millimetres;
                        ' storing in an Integer rounds, e.g. 0.98425 ft becomes 300, and the size
                        ' reads as b x h such as '300x600'.
                        Dim bWidth As Integer = RevitVersionClass.GetElemParameter(Item, "b").AsDouble * 304.8
                        Dim bHeight As Integer = RevitVersionClass.GetElemParameter(Item, "h").AsDouble * 304.8
                        tempSize = bWidth & "x" & bHeight
                    ElseIf Not RevitVersionClass.GetElemParameter(Item, "b") Is Nothing Then
                        ' With only a b parameter, the size is that single number, such as '1010'.
                        Dim Elemvalue As Integer = RevitVersionClass.GetElemParameter(Item, "b").AsDouble * 304.8
                        tempSize = Elemvalue
                    End If
                End If


                ' Contains and IndexOf both use the first occurrence, so the boundary check below
                ' judges only that occurrence.
                If Not tempName.Contains(checkName) Then
                    '如果找到的类型名称不包含设置名称，则跳出
                    Continue For
                Else
                    '如果完全包含  如：工字钢  工字钢-普通 
                    Dim index = tempName.IndexOf(checkName)
                    Dim nextIndex = index + checkName.Length
                    ' Reaching the end of the type name right after the match means nothing
                    ' follows the requested text.
                    If tempName.Length = nextIndex Then
                        '工字钢=工字钢 ： 优先级最高
                        If String.IsNullOrEmpty(Size) AndAlso Not String.IsNullOrEmpty(tempSize) Then
                            '如果尺寸为空 则第二优先级
                            ymd = Item
                        ElseIf Not String.IsNullOrEmpty(Size) AndAlso Not String.IsNullOrEmpty(tempSize) AndAlso Size <> tempSize Then
                            '如 YHB200-75 温凝土板
                            Dim sizes = Size.Split(CChar("x"))
                            '互换后 使用模型的尺寸-
                            Dim swappedSize = If(sizes.Length > 1, sizes(1) & "x" & sizes(0), Size)
                            ' Example: requested 300x600 and type 600x300 differ, but the swap
                            ' gives 600x300, so the type becomes the fallback; other mismatches
                            ' are skipped without changing it.
                            If swappedSize = tempSize Then ymd = Item
                            Continue For
                        Else
                            '返回一个
                            ymdC = Item
                            ' Equal sizes, or a type that has no size, count as the best match and
                            ' end the search.
                            Return Item.Id.IntegerValue
                        End If
                    Else
                        ' A letter or digit right after the match means the name merely starts
                        ' with the requested text, e.g. KL inside KL2, so the type is rejected,
                        ' while KL-1 passes; characters outside A-Z, a-z and 0-9, Chinese ones
                        ' included, count as a boundary.
                        Dim ss = tempName(nextIndex)
                        If regex.IsMatch(ss) Then
                            '非完全包含且下个字符为字母 或数字 则认为是非匹配 继续遍历
                            Continue For
                        Else
                            '非完全包含 且下个字符为 - 或 —则认为是匹配
                            If String.IsNullOrEmpty(Size) AndAlso Not String.IsNullOrEmpty(tempSize) Then
                                '如果尺寸为空 则第二优先级
                                ymd = Item
                            ElseIf Not String.IsNullOrEmpty(Size) AndAlso Not String.IsNullOrEmpty(tempSize) AndAlso Size <> tempSize Then
                                '如 YHB200-75 温凝土板
                                Dim sizes = Size.Split(CChar("x"))
                                '互换后 使用模型的尺寸-
                                Dim swappedSize = If(sizes.Length > 1, sizes(1) & "x" & sizes(0), Size)
                                If swappedSize = tempSize Then ymd = Item
                                Continue For
                            Else
                                '返回一个
                                ymdC = Item
                                Return Item.Id.IntegerValue
                            End If
                        End If
                    End If
                End If
            Next
            ' ymd holds the last fallback met in collection order.
            If Not ymd Is Nothing Then
                '如果没有尺寸且包含匹配项 则
                Return ymd.Id.IntegerValue
            ElseIf Not ymdC Is Nothing Then
                Return ymdC.Id.IntegerValue
            Else
                Return -1
            End If
        End Function

#Region "属性配筋语法"
        ''' <summary>
        ''' A non-empty value failing regexSize_ is reported and dropped when isMesg is set, but
        ''' stored as typed otherwise; accepted values have X, × and * turned into x, which Width
        ''' and Height split on.
        ''' </summary>
        Public Property RSize As String
            Get
                Return Me._rSize
            End Get
            Set(ByVal value As String)
                If Not String.IsNullOrEmpty(value) AndAlso Not regexSize_.IsMatch(value) Then
                    '错误提示
                    If isMesg Then
                        MsgBox("请输入正确格式! 梁请输入： 正整数+‘*’或 ‘x’+正整数 如: 500*500、500x500", vbOKOnly, "提示")
                    Else
                        Me._rSize = value
                    End If
                Else
                    Me._rSize = value.Replace("X", "x").Replace("×", "x").Replace("*", "x")
                End If

            End Set
        End Property
        ''' <summary>
        ''' Part before the first x, converted from millimetres to feet; '500x600' gives 500 / 304.8
        ''' ≈ 1.640.
        ''' </summary>
        Friend Function Width() As Double
            Return CDbl(_rSize.Split("x").First) / 304.8
        End Function
        ''' <summary>
        ''' Part after the last x; '500x600' gives 600 / 304.8 ≈ 1.969 feet.
        ''' </summary>
        Friend Function Height() As Double
            Return CDbl(_rSize.Split("x").Last) / 304.8
        End Function

        Public Property UpperSteel As String
            Get
                Return Me._UpperSteel
            End Get
            Set(ByVal value As String)
                value = value.ToUpper
                Dim errValue As String = ""
                ' And evaluates both sides, so Verify runs even for an empty string, yet an empty
                ' value still takes the accepted branch and clears the field.
                If value <> "" And Not RegexClass.Verify("上部通长筋", value, errValue) Then
                    ' The field name in RebarCorrectList is what GetCaption reads as a format
                    ' error; with isMesg the message is shown and the old value kept, otherwise
                    ' the invalid text is stored anyway.
                    If Not RebarCorrectList.Contains("上部通长筋") Then RebarCorrectList.Add("上部通长筋")
                    If isMesg Then
                        MsgBox(errValue, vbOKOnly, "提示")
                    Else
                        Me._UpperSteel = value
                    End If
                Else
                    If RebarCorrectList.Contains("上部通长筋") Then RebarCorrectList.Remove("上部通长筋")
                    Me._UpperSteel = value
                    ' Edits are not pushed to instances while the row carries the repeated-floor
                    ' caption.
                    If _groupCaption <> "所属楼层重复选择" Then
                        ' Puids and ProperInfoList are parallel lists: index i is one instance id
                        ' and its property collection.
                        For i = 0 To Puids.Count - 1
                            Dim Pid = Puids(i)
                            Dim pcol = ProperInfoList(i)
                            ' A Collection item cannot be replaced by key, so it is removed and
                            ' re-added, which moves it to the end; a key the collection lacks is
                            ' not added.
                            If pcol.Contains("sbtcj") Then
                                pcol.Remove("sbtcj")
                                pcol.Add(value, "sbtcj")
                            End If
                            ' Save writes all of the row's valid fields for this instance, not
                            ' only the edited one.
                            Save(Pid)
                            SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "sbtcj", _UpperSteel)
                        Next
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Same flow as UpperSteel, using the 下部通长筋 rule and the xbtcj key.
        ''' </summary>
        Public Property LowerSteel As String
            Get
                Return Me._LowerSteel
            End Get
            Set(ByVal value As String)
                value = value.ToUpper
                Dim errValue As String = ""
                If value <> "" And Not RegexClass.Verify("下部通长筋", value, errValue) Then
                    If Not RebarCorrectList.Contains("下部通长筋") Then RebarCorrectList.Add("下部通长筋")
                    If isMesg Then
                        MsgBox(errValue, vbOKOnly, "提示")
                    Else
                        Me._LowerSteel = value
                    End If
                Else
                    If RebarCorrectList.Contains("下部通长筋") Then RebarCorrectList.Remove("下部通长筋")
                    Me._LowerSteel = value
                    If _groupCaption <> "所属楼层重复选择" Then
                        For i = 0 To Puids.Count - 1
                            Dim Pid = Puids(i)
                            Dim pcol = ProperInfoList(i)
                            If pcol.Contains("xbtcj") Then
                                pcol.Remove("xbtcj")
                                pcol.Add(value, "xbtcj")
                            End If
                            Save(Pid)
                            SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "xbtcj", _LowerSteel)
                        Next
                    End If

                End If
            End Set
        End Property
        ''' <summary>
        ''' Checked with the 腰筋 rule but listed in RebarCorrectList as 侧面筋(总配筋值); stored under key
        ''' yj.
        ''' </summary>
        Public Property LateralSteel As String
            Get
                Return Me._LateralSteel
            End Get
            Set(ByVal value As String)
                value = value.ToUpper
                Dim errValue As String = ""
                If value <> "" And Not RegexClass.Verify("腰筋", value, errValue) Then
                    If Not RebarCorrectList.Contains("侧面筋(总配筋值)") Then RebarCorrectList.Add("侧面筋(总配筋值)")
                    If isMesg Then
                        MsgBox(errValue, vbOKOnly, "提示")
                    Else
                        Me._LateralSteel = value
                    End If
                Else
                    If RebarCorrectList.Contains("侧面筋(总配筋值)") Then RebarCorrectList.Remove("侧面筋(总配筋值)")
                    Me._LateralSteel = value
                    If _groupCaption <> "所属楼层重复选择" Then
                        For i = 0 To Puids.Count - 1
                            Dim Pid = Puids(i)
                            Dim pcol = ProperInfoList(i)
                            If pcol.Contains("yj") Then
                                pcol.Remove("yj")
                                pcol.Add(value, "yj")
                            End If
                            Save(Pid)
                            SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "yj", _LateralSteel)
                        Next
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Stirrups are stored under key lgj; unlike the bar setters, the instance collections are
        ''' left alone and only the database is written.
        ''' </summary>
        Public Property Hooping As String
            Get
                Return Me._hooping
            End Get
            Set(ByVal value As String)
                value = value.ToUpper
                Dim errValue As String = ""
                If value <> "" AndAlso Not RegexClass.Verify("箍筋", value, errValue) Then
                    If Not RebarCorrectList.Contains("箍筋") Then RebarCorrectList.Add("箍筋")
                    If value <> "" Then
                        If isMesg Then
                            MsgBox(errValue, vbOKOnly, "提示")
                        Else
                            Me._hooping = value
                        End If
                    End If
                Else
                    If RebarCorrectList.Contains("箍筋") Then RebarCorrectList.Remove("箍筋")
                    Me._hooping = value
                    If _groupCaption <> "所属楼层重复选择" Then
                        For j = 0 To Puids.Count - 1
                            Dim pid = Puids(j)
                            Dim pCol = ProperInfoList(j)
                            Save(pid)
                            SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(pid, "lgj", _hooping) '2022-02-15 更改拉筋数据同步
                        Next
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Ties are checked with the same 箍筋 rule as stirrups, listed as 拉筋 when wrong, and written
        ''' under key ljj.
        ''' </summary>
        Public Property StretchingSteel As String
            Get
                Return Me._StretchingSteel
            End Get
            Set(ByVal value As String)
                value = value.ToUpper
                Dim errValue As String = ""
                If value <> "" AndAlso Not RegexClass.Verify("箍筋", value, errValue) Then
                    If Not RebarCorrectList.Contains("拉筋") Then RebarCorrectList.Add("拉筋")
                    If value <> "" Then
                        If isMesg Then
                            MsgBox(errValue, vbOKOnly, "提示")
                        Else
                            Me._StretchingSteel = value
                        End If
                    End If
                Else
                    If RebarCorrectList.Contains("拉筋") Then RebarCorrectList.Remove("拉筋")
                    Me._StretchingSteel = value
                    If _groupCaption <> "所属楼层重复选择" Then
                        For j = 0 To Puids.Count - 1
                            Dim pid = Puids(j)
                            Dim pCol = ProperInfoList(j)
                            Save(pid)
                            SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(pid, "ljj", _StretchingSteel) '2022-02-15 更改拉筋数据同步
                        Next
                    End If
                End If

            End Set
        End Property
        ''' <summary>
        ''' The leg type must be a whole number no larger than the bigger bar count of the top and
        ''' bottom through bars; anything else resets it to '0' and GjzsId to 0.
        ''' </summary>
        Public Property TypeSteel As String
            Get
                Return Me._typeSteel
            End Get
            Set(ByVal value As String)
                Dim num1 = 0
                Dim num2 = 0
                Dim regexNumber As Regex = New Regex("\d")
                ' The leading digits count as the bar count, so "4C25" gives 4 and "12C25"
                ' gives 12. An entry starting with a letter counts as 0.
                If _UpperSteel <> "" AndAlso regexNumber.IsMatch(_UpperSteel.First.ToString) Then '2022-02-15 解决一边为空就转换不了成功的问题
                    num1 = CInt(Regex.Match(_UpperSteel, "^\d+").Value)
                End If
                If _LowerSteel <> "" AndAlso regexNumber.IsMatch(_LowerSteel.First.ToString) Then
                    num2 = CInt(Regex.Match(_LowerSteel, "^\d+").Value)
                End If
                ' Example: top 4C25 and bottom 2C20 give a limit of 4, so '4' is accepted while
                ' '6', '' or '4a' reset the type to '0'.
                If Regex.IsMatch(value, "^\d+$") AndAlso CInt(value) <= Math.Max(num1, num2) Then
                    Me._typeSteel = value
                    '2002-12-12 解决箍筋类型发生改变后 如果第一次 f发改变 第二次又改回来的问题
                    If GjzsId = 0 Then
                        ' GetZs runs only while no figure is set; with one already set, InsChange
                        ' below works out the figure per instance.
                        GetZs()
                    End If
                    ' Per instance, InsChange rebuilds the stirrup figure records and Save then
                    ' writes the row's fields.
                    If _groupCaption <> "所属楼层重复选择" AndAlso GjzsId <> 0 Then
                        For j = 0 To Puids.Count - 1
                            Dim pid = Puids(j)
                            Dim pCol = ProperInfoList(j)
                            InsChange(pid, pCol)
                            Save(pid)
                        Next
                    End If
                Else
                    ' Setting GjzsId to 0 also writes 0 into each collection's GJZS; GetZs then
                    ' looks for figures named for type '0' and sets GjzsId only if one exists.
                    Me._typeSteel = "0"
                    GjzsId = 0
                    zzNumberList.Clear()
                    GetZs()
                End If
            End Set
        End Property
#End Region
        Public Property GroupCaption As String
            Get
                Return Me._groupCaption
            End Get
            Set(ByVal value As String)
                Me._groupCaption = value
            End Set
        End Property
        ''' <summary>
        ''' Mirrors the id into the GJZS entry of every instance collection that already has that
        ''' key, re-adding it at the end.
        ''' </summary>
        Public Property GjzsId As Integer
            Get
                Return Me._gjzsId
            End Get
            Set(ByVal value As Integer)
                Me._gjzsId = value
                For Each Pcol In ProperInfoList
                    If Pcol.Contains("GJZS") Then
                        Pcol.Remove("GJZS")
                        Pcol.Add(GjzsId, "GJZS")
                    End If
                Next
            End Set
        End Property
        ''' <summary>
        ''' Adds name to RebarCorrectList when a non-empty value fails rule key, passing errorValue
        ''' on to RegexClass.Verify, and returns the value unchanged whether it passes or not.
        ''' </summary>
        Private Function Verify(ByVal value As String, ByVal key As String, name As String, ByRef errorValue As String) As String
            If Not String.IsNullOrEmpty(value) AndAlso Not RegexClass.Verify(key, value, errorValue) Then
                If Not RebarCorrectList.Contains(name) Then RebarCorrectList.Add(name)
            End If
            Return value
        End Function

        ''' <summary>
        ''' Public entry for recomputing the status caption.
        ''' </summary>
        Public Sub SetGroupCaption()
            GetCaption()
        End Sub
        ''' <summary>
        ''' 分配建筑集合
        ''' </summary>
        Private Sub GetCaption()
            ' Checks run in a fixed order and the first failure sets the caption: floors, repeated
            ' floor choice, kind, all rebar fields empty, any invalid field, no stirrup figure;
            ' only when all pass is the row marked correct.
            If String.IsNullOrEmpty(_floors) Then
                _groupCaption = "未设置所属楼层"
            Else
                ' The repeated-floor caption is set elsewhere and kept here with IsCF raised; it
                ' clears only once the floors become empty. Every other path ends with IsCF False.
                If _groupCaption = "所属楼层重复选择" Then
                    _groupCaption = "所属楼层重复选择"
                    IsCF = True
                    Return
                Else
                    If String.IsNullOrEmpty(_kind) Then
                        _groupCaption = "未设置所属构件"
                    Else
                        If String.IsNullOrEmpty(_UpperSteel) AndAlso
                                String.IsNullOrEmpty(_LowerSteel) AndAlso
                                String.IsNullOrEmpty(_LateralSteel) AndAlso
                                String.IsNullOrEmpty(_hooping) AndAlso
                                String.IsNullOrEmpty(_typeSteel) AndAlso
                                String.IsNullOrEmpty(_StretchingSteel) Then
                            _groupCaption = "缺少配筋信息"
                        Else
                            If RebarCorrectList.Count > 0 Then
                                _groupCaption = "配筋信息不满足格式要求"
                            Else
                                If GjzsId = 0 Then
                                    _groupCaption = "箍筋类型未匹配到箍筋图形"
                                Else
                                    _groupCaption = "正确识别到梁配筋"
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            IsCF = False
        End Sub
        Private Sub GetZs()
            ' Reads every beam row of gj_gjzs_defaultinfo and keeps the ids whose zsname, split on
            ' '-', has _typeSteel as its second part, e.g. '矩形-4' for type '4'. The first such id
            ' becomes GjzsId; with no match GjzsId stays as it was, though zzNumberList is
            ' emptied.
            Dim LimbGraph = New LimbGraphClass
            Dim existsql = "Select *from gj_gjzs_defaultinfo where classtype='梁'"
            Dim ds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(existsql, ds, Nothing)
            zzNumberList.Clear()
            For Each item As DataRow In ds.Tables(0).Rows
                Dim id = CInt(item("id"))
                Dim ss = CStr(item("zsname")).Split(CChar("-"))(1)
                If ss = _typeSteel Then
                    zzNumberList.Add(id)
                End If
            Next
            If zzNumberList.Count > 0 Then
                GjzsId = zzNumberList(0)
            End If

        End Sub
        ''获取箍筋类型
        Public Function InsChange(ByVal Insid As Integer, ProperInfoCol As Collection) As Boolean
            ' Without an element there is nothing for SaveIns to take a level and calculation base
            ' from, so False is returned.
            If Elem Is Nothing Then
                Return False
            End If
            Dim typenum1 = 0
            Dim typenum2 = 0
            ' The top and bottom bar texts go to GirderUpperAndLowerInfoAnaly together with
            ' typenum1 and typenum2, which then feed GetLimbNumId; an empty side leaves its number
            ' at 0.
            If Me._UpperSteel.Length > 0 Then
                RebarEngine.BeamCheckClass.GirderUpperAndLowerInfoAnaly(Me._UpperSteel, typenum1, Nothing, True)
            End If
            If Me._LowerSteel.Length > 0 Then
                RebarEngine.BeamCheckClass.GirderUpperAndLowerInfoAnaly(Me._LowerSteel, typenum2, Nothing, False)
            End If

            Dim kind As String = "梁"
            Dim num As Integer = Me.GjzsId
            Dim gjzsVal As String = ""
            If ProperInfoCol.Contains("GJZS") Then gjzsVal = ProperInfoCol("GJZS").ToString
            Dim idnum As Integer
            ' When the instance already carries a positive numeric GJZS, the figure comes from
            ' GetLimbNumId for '矩形-' plus the type, falling back to GjzsId if that gives 0, and
            ' the method ends after saving it.
            If Not String.IsNullOrWhiteSpace(gjzsVal) AndAlso
                IsNumeric(gjzsVal) AndAlso
                CDbl(gjzsVal) > 0 Then
                idnum = CInt(gjzsVal)
                Dim ghj As Integer = RebarEngine.LimbBaseClass.Load_gj_gjzs_default_cj_count(idnum)
                idnum = RebarEngine.BeamCheckClass.GetLimbNumId(typenum1, typenum2, "矩形-" & Me._typeSteel)
                If idnum <> 0 Then
                    num = idnum
                End If
                If num > 0 Then
                    UpdateGjzsValue(Insid, "GJZS", num.ToString, ProperInfoCol)
                    Return True
                End If
            End If
            ' Otherwise the default figures for '矩形-' plus the type are scanned for a zsname whose
            ' second part equals the type; num starts as GjzsId, so it keeps that value when no
            ' row matches.
            Dim dsGJ As DataSet = RebarEngine.LimbBaseClass.Load_gj_gjzs_default_info("矩形-" & Me._typeSteel, kind)
            If Not dsGJ Is Nothing Then
                For Each item As DataRow In dsGJ.Tables(0).Rows
                    Dim id = CInt(item("id"))
                    Dim nameitem = CStr(item("zsname")).Split("-")(1)
                    If nameitem = Me._typeSteel Then
                        num = id
                        Exit For
                    End If
                Next
                If num > 0 Then
                    '存在则赋值
                    UpdateGjzsValue(Insid, "GJZS", num.ToString, ProperInfoCol)
                End If
            Else
                ' A failed lookup returns False and leaves the instance untouched.
                num = 0
                Return False
            End If

            ' With no figure at all, the generated stirrup records (isEdit=0) of this instance are
            ' deleted, its GJZS becomes 0 and the type becomes '0', yet True is returned so
            ' callers still go on to save the bars.
            If num = 0 Then
                '2022-2-21 修改梁配筋数据-箍筋类型匹配不到也应该保存数据
                Dim delSql = $"delete from gj_ins_gjzs_cjinfo where pid='{Insid}' and isEdit=0"
                g_db.ExecSQLPara(delSql, True, "", CommandType.Text)
                delSql = $"delete from gj_ins_gjzs_gjinfo where pid='{Insid}' and isEdit=0"
                g_db.ExecSQLPara(delSql, True, "", CommandType.Text)
                SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Insid, "GJZS", 0)
                Me._typeSteel = num.ToString
            End If
            Return True
        End Function
        ''' <summary>
        ''' Writes the figure id as the instance property, then rebuilds its records twice through
        ''' SaveIns, first with ISHXQZS 1 and isGjzs False, then with 0 and True; value must be
        ''' numeric for CInt.
        ''' </summary>
        Public Sub UpdateGjzsValue(pubid As Integer, keyValue As String, value As String, ProperInfoCol As Collection) '更新污染的箍筋数据
            UpdateIns_cpt_item_rebar_propertyValue(pubid, keyValue, value)
            SaveIns(pubid, CInt(value), True, 1, Me.Elem, False, ProperInfoCol)
            SaveIns(pubid, CInt(value), True, 0, Me.Elem, True, ProperInfoCol)
        End Sub
        ''' <summary>
        ''' Routes one property write for instance id to SqlRebarData.
        ''' </summary>
        Sub UpdateIns_cpt_item_rebar_propertyValue(ByVal id As Integer, ByVal key As String, ByVal value As String)
            SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(id, key, value)
        End Sub
        ''' <summary>
        ''' Writes each rebar field to instance Pid only when it is empty or passes its rule, so an
        ''' invalid entry leaves the stored value as it was; ties share the 箍筋 rule with stirrups.
        ''' </summary>
        Sub Save(Pid As Integer)
            If Not String.IsNullOrEmpty(UpperSteel) AndAlso Not RegexClass.Verify("上部通长筋", UpperSteel, "") Then

            Else
                SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "sbtcj", UpperSteel)
            End If

            If Not String.IsNullOrEmpty(LowerSteel) AndAlso Not RegexClass.Verify("下部通长筋", LowerSteel, "") Then

            Else
                SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "xbtcj", LowerSteel)
            End If

            If Not String.IsNullOrEmpty(LateralSteel) AndAlso Not RegexClass.Verify("腰筋", LateralSteel, "") Then

            Else
                SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "yj", LateralSteel)
            End If

            If Not String.IsNullOrEmpty(Hooping) AndAlso Not RegexClass.Verify("箍筋", Hooping, "") Then

            Else
                SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "lgj", Hooping)
            End If

            If Not String.IsNullOrEmpty(StretchingSteel) AndAlso Not RegexClass.Verify("箍筋", StretchingSteel, "") Then

            Else
                SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "ljj", StretchingSteel)
            End If

            ' The figure id is written only when the type passes regexZS and a figure has been
            ' matched.
            If regexZS.IsMatch(TypeSteel) AndAlso GjzsId <> 0 Then
                SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(Pid, "gjzs", GjzsId.ToString)
            End If


        End Sub
        ''' <summary>
        ''' Builds a CalBase from the element and hands it, with the flags and the instance
        ''' collection, to PolegjzsClass, which saves figure gjId for instance pubid.
        ''' </summary>
        Sub SaveIns(pubid As Integer, gjId As Integer, isPrj As Boolean, ISHXQZS As Integer, ele As Element, isGjzs As Boolean, ProperInfoCol As Collection)
            Dim FloorValue As Element = RevitFloorClass.GetElemFloorLevel(m_doc, ele) '获取所属楼层
            Dim calB As CalBase = ElemTurnCalBase(ele)
            Dim poleGJ As New PolegjzsClass '创建柱筋种类类

            poleGJ.Init(calB, isPrj, ISHXQZS, ProperInfoCol)
            poleGJ.SaveIns(gjId, pubid, isGjzs, isPrj)
        End Sub
        ''' <summary>
        ''' Pushes every current field into each instance collection, runs InsChange and Save per
        ''' instance, then refreshes the caption; the caption is refreshed even when Puids is
        ''' Nothing.
        ''' </summary>
        Sub SaveData()
            If Not Puids Is Nothing Then
                For i = 0 To Puids.Count - 1
                    Dim Pid = Puids(i)
                    Dim pcol = ProperInfoList(i)
                    If pcol.Contains("sbtcj") Then
                        pcol.Remove("sbtcj")
                        pcol.Add(UpperSteel, "sbtcj")
                    End If
                    If pcol.Contains("xbtcj") Then
                        pcol.Remove("xbtcj")
                        pcol.Add(LowerSteel, "xbtcj")
                    End If
                    If pcol.Contains("lgj") Then
                        pcol.Remove("lgj")
                        pcol.Add(Hooping, "lgj")
                    End If
                    If pcol.Contains("yj") Then
                        pcol.Remove("yj")
                        pcol.Add(LateralSteel, "yj")
                    End If
                    If pcol.Contains("ljj") Then
                        pcol.Remove("ljj")
                        pcol.Add(StretchingSteel, "ljj")
                    End If
                    ' GJZS receives TypeSteel here, so InsChange takes its GetLimbNumId branch
                    ' whenever the type is a positive number and its table lookup otherwise.
                    If pcol.Contains("GJZS") Then
                        pcol.Remove("GJZS")
                        pcol.Add(TypeSteel, "GJZS")
                    End If
                    InsChange(Pid, pcol)
                    Save(Pid)
                Next
            End If
            SetGroupCaption()
        End Sub
    End Class

End Class
