' Holds one rebar-table row for column elements and checks its section, bar and stirrup entries,
' then pushes accepted values to every instance the row covers. Each setter checks its text with a
' RegexLib rule and records failures in RebarCorrectList. Accepted values are written into the
' ProperInfoList collection and the database for each matching Puids entry, then InsChange and
' Save are called. Puids and ProperInfoList are paired by index. GetZs looks up stirrup graphics
' that fit the section, stirrup type and bar counts, so the bar values and _typeSteel must be set
' before it runs. GetCaption then sorts the row into a group from RebarCorrectList, the stored
' values and _gjzsId.
Option Strict Off
Imports Autodesk.Revit.UI.Selection
Imports System.Text.RegularExpressions
Imports System.Object
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports System.Text
Imports Autodesk.Revit.DB
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports RevitLibIxreVik

Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements FuncIxreVik.BaseFormInterFace, FuncIxreVik.IModelChangeUpdata
    Partial Public Class PoleRebarTableDataClass
        '所属楼层（唯一）
        '所属构件
        '所属截面
        ''' <summary>
        ''' Returns the id of a type in mTypeCol whose name holds name, preferring a matching
        ''' section, or -1 if none fits. A type whose section equals the element's, or whose section
        ''' is empty, returns at once; other candidates are kept and the last one seen wins.
        ''' </summary>
        Private Function GetContainsTypeIds(ByVal mTypeCol As Collection, ByRef name As String) As Integer
            ' Type names are upper-cased below too, so the name search ignores case.
            Dim name_Upper As String = name.ToUpper()
            ' Used after a match to reject a hit followed by another letter or digit, so that a
            ' name KZ1 does not match type KZ10.
            Dim regexZm As New Regex("[A-Za-z0-9]")
            Dim regexNumber As New Regex("\d")
            Dim mDic As New Dictionary(Of Integer, Integer)
            Dim sectionStr As String = Nothing
            ' The element's section comes from its name first and from RSize second. Normalising
            ' maps X, × and * to x and strips both kinds of bracket, so a match such as (500*600)
            ' becomes 500x600.
            If regexSize.IsMatch(name_Upper) Then
                sectionStr = regexSize.Match(name_Upper).Value
                sectionStr = sectionStr.Replace("X", "x").Replace("×", "x").Replace("*", "x").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "")
                ' The size text is removed so that only the bare name is searched for inside the
                ' type names.
                name_Upper = regexSize.Replace(name_Upper, "")
            ElseIf Not String.IsNullOrEmpty(RSize) AndAlso regexSize.IsMatch(RSize) Then
                sectionStr = RSize
                sectionStr = sectionStr.Replace("X", "x").Replace("×", "x").Replace("*", "x").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "")
            ElseIf Not String.IsNullOrEmpty(RSize) AndAlso (RSize.ToUpper().Contains("D") OrElse regexNumber.IsMatch(RSize)) Then
                sectionStr = RSize.Replace("D", "")
                sectionStr = sectionStr.Replace("X", "x").Replace("×", "x").Replace("*", "x").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "")
            End If
            Dim galleryFamilySymbol As FamilySymbol = Nothing
            Dim galleryFamilySymbol_ As FamilySymbol = Nothing
            For Each mType As FamilySymbol In mTypeCol
                Dim typeName As String = mType.Name.ToUpper()
                Dim sectionStr_ As String = Nothing
                ' A type's section comes from its own name when it holds a size; otherwise it is
                ' built from its b and h parameters.
                If regexSize.IsMatch(typeName) Then
                    sectionStr_ = regexSize.Match(typeName).Value
                    sectionStr_ = sectionStr_.Replace("X", "x").Replace("×", "x").Replace("*", "x").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "")
                    typeName = regexSize.Replace(typeName, "")
                Else
                    ' With h the section is "bxh", the rectangular form. Without h it is just b,
                    ' the round form.
                    If RevitVersionClass.GetElemParameter(mType, "h") IsNot Nothing Then
                        ' Revit stores lengths in feet; multiplying by 304.8 gives millimetres.
                        ' Assigning to Integer rounds, so b = 1.64042 ft gives 500.
                        Dim bValue As Integer = RevitVersionClass.GetElemParameter(mType, "b").AsDouble * 304.8
                        Dim hValue As Integer = RevitVersionClass.GetElemParameter(mType, "h").AsDouble * 304.8
                        sectionStr_ = CStr(bValue) & "x" & CStr(hValue)
                    Else
                        Dim bValue As Integer = RevitVersionClass.GetElemParameter(mType, "b").AsDouble * 304.8
                        sectionStr_ = CStr(bValue)
                    End If
                End If
                ' The containment test runs on the type name after its size text is removed, so
                ' digits in the size cannot cause a false hit.
                If Not typeName.Contains(name_Upper) Then
                    Continue For
                End If
                ' index_ is the position just after the matched name, which is used to look at the
                ' following character.
                Dim index As Integer = typeName.IndexOf(name_Upper)
                Dim index_ As Integer = index + name_Upper.Length
                ' The name ends the type name, so there is no following character to check.
                If typeName.Length = index_ Then
                    ' The element has no section but the type does. The type becomes a fallback
                    ' candidate instead of returning at once.
                    If String.IsNullOrEmpty(sectionStr) AndAlso Not String.IsNullOrEmpty(sectionStr_) Then '构件没有截面信息，构件类型有截面信息时，第一选择符合筋名信息的构件类型
                        galleryFamilySymbol = mType
                    ElseIf Not String.IsNullOrEmpty(sectionStr) AndAlso Not String.IsNullOrEmpty(sectionStr_) AndAlso sectionStr <> sectionStr_ Then '构件和构件类型都有截面信息，但是不同时，可能存在顺序相反的情况，所以处理顺序反过来判断，以防漏判
                        If sectionStr.Contains("x") Then
                            Dim lits As String() = sectionStr.Split("x")
                            ' sectionStr itself is replaced with the swapped form.
                            sectionStr = lits(1) & "x" & lits(0)
                        End If
                        If sectionStr = sectionStr_ Then
                            galleryFamilySymbol = mType
                        End If
                    Else '构件和构件类型都有截面信息，且有相等的情况，就直接返回处理
                        ' This branch is reached when the sections are equal, or when the type has
                        ' no section.
                        galleryFamilySymbol_ = mType
                        Return mType.Id.IntegerValue
                    End If
                Else
                    ' Assigning the Char at index_ to a String gives a one-character string for
                    ' the regex test.
                    Dim nextS As String = typeName(index_)
                    ' For the name KZ1, type KZ10 has "0" next and is skipped; type KZ1-A has "-"
                    ' next and goes on.
                    If regexZm.IsMatch(nextS) Then Continue For
                    If String.IsNullOrEmpty(sectionStr) AndAlso Not String.IsNullOrEmpty(sectionStr_) Then '构件没有截面信息，构件类型有截面信息时，第一选择符合筋名信息的构件类型
                        galleryFamilySymbol = mType
                    ElseIf Not String.IsNullOrEmpty(sectionStr) AndAlso Not String.IsNullOrEmpty(sectionStr_) AndAlso sectionStr <> sectionStr_ Then '构件和构件类型都有截面信息，但是不同时，可能存在顺序相反的情况，所以处理顺序反过来判断，以防漏判
                        If sectionStr.Contains("x") Then
                            Dim lits As String() = sectionStr.Split("x")
                            sectionStr = lits(1) & "x" & lits(0)
                        End If
                        If sectionStr = sectionStr_ Then
                            galleryFamilySymbol = mType
                        End If
                    Else '构件和构件类型都有截面信息，且有相等的情况，就直接返回处理
                        galleryFamilySymbol_ = mType
                        Return mType.Id.IntegerValue
                    End If
                End If
            Next
            ' No direct hit was found, so the recorded candidate is used.
            If galleryFamilySymbol IsNot Nothing Then
                Return galleryFamilySymbol.Id.IntegerValue
            ElseIf galleryFamilySymbol_ IsNot Nothing Then
                Return galleryFamilySymbol_.Id.IntegerValue
            End If
            ' -1 tells the caller no type matched.
            Return -1 '其他情况不赋值
        End Function

        '截面
        ''' <summary>
        ''' Accepts text that matches regexSize_, contains a D, or contains any digit. Interactive
        ''' mode rejects other text and keeps the old value. Batch mode stores it raw, without
        ''' normalising.
        ''' </summary>
        Public Property RSize() As String
            Get
                Return _rSize
            End Get
            '矩形柱截面尺寸不满足格式要求。
            Set(ByVal value As String)
                Dim regex As New Regex("\d")
                If Not String.IsNullOrEmpty(value) Then
                    ' Text is rejected only when all three tests fail. So "500*500", "D500" and
                    ' "C30" pass, while "ABC" is refused.
                    If Not regexSize_.IsMatch(value) AndAlso (Not value.ToUpper().Contains("D")) AndAlso (Not regex.IsMatch(value)) Then
                        ' isMesg selects interactive mode, where bad input is shown to the user
                        ' rather than stored.
                        If TableChangeFrm.isMesg Then
                            MsgBox("请输入正确格式! 矩形柱请输入： 正整数+‘*’或 ‘x’+正整数 如: 500*500、500x500" + "圆柱请输入：‘D’+ 正整数 如: D500", vbOKOnly, "提示")
                        Else
                            _rSize = value
                        End If
                        ' Leaving here skips the separator normalisation below, so a rejected
                        ' batch value stays exactly as given.
                        Exit Property
                    End If
                End If
                ' Separators become x so that Width and Height can split on it, for example
                ' "500*600" becomes "500x600".
                _rSize = value.Replace("X", "x").Replace("×", "x").Replace("*", "x")
            End Set
        End Property

        ''' <summary>
        ''' Takes the first part of the size and converts millimetres to feet, for example "500x600"
        ''' gives 500 / 304.8 ≈ 1.640 ft.
        ''' </summary>
        Friend Function Width() As Double
            Return CDbl(_rSize.Split("x").First) / 304.8
        End Function
        ''' <summary>
        ''' Takes the last part. A size with no x yields the same number as Width.
        ''' </summary>
        Friend Function Height() As Double
            Return CDbl(_rSize.Split("x").Last) / 304.8
        End Function
        '全部纵向钢筋
        ''' <summary>
        ''' Full longitudinal bars and the corner/B-side/H-side bars exclude each other. Setting a
        ''' non-empty value here clears the other three in memory, in the collections and in the
        ''' database.
        ''' </summary>
        Public Property ZXSteel() As String
            Get
                Return _zXSteel
            End Get
            Set(ByVal value As String)
                ' Upper-casing happens before both checking and storing, so the field and the
                ' database hold the upper-case text.
                value = value.ToUpper()
                Dim errorValue As String = ""
                ' The corner, B-side and H-side bars use the same "角筋1" rule. A failure adds the
                ' field name to RebarCorrectList, which GetCaption reads to choose the
                ' format-error caption.
                If value <> "" And Not RegexLib.RegexClass.Verify("角筋1", value, errorValue) Then
                    If Not RebarCorrectList.Contains("全部纵向钢筋") Then
                        RebarCorrectList.Add("全部纵向钢筋")
                    End If
                    ' Interactive mode shows the error and keeps the old value. Batch mode stores
                    ' the bad value, and the list entry keeps the row flagged.
                    If TableChangeFrm.isMesg Then
                        MsgBox(errorValue, MsgBoxStyle.OkOnly, "提示")
                        Exit Property
                    Else
                        _zXSteel = value
                    End If
                Else
                    ' A valid or empty value removes the field's flag.
                    If RebarCorrectList.Contains("全部纵向钢筋") Then
                        RebarCorrectList.Remove("全部纵向钢筋")
                    End If
                    _zXSteel = value
                    ' Only a non-empty value clears the three other bar fields. Setting it to
                    ' empty leaves them alone and writes nothing to the database.
                    If Not String.IsNullOrEmpty(_zXSteel) Then
                        If RebarCorrectList.Contains("角筋") Then
                            RebarCorrectList.Remove("角筋")
                        End If
                        If RebarCorrectList.Contains("B边一侧中部筋") Then
                            RebarCorrectList.Remove("B边一侧中部筋")
                        End If
                        If RebarCorrectList.Contains("H边一侧中部筋") Then
                            RebarCorrectList.Remove("H边一侧中部筋")
                        End If
                        'B边一侧中部筋
                        _bCentralTendon = ""
                        'H边一侧中部筋
                        _hCentralTendon = ""
                        '角筋
                        _angleSteel = ""

                        ' Rows in the "所属楼层重复选择" group are only kept in memory; no instance is
                        ' updated.
                        If _groupCaption <> "所属楼层重复选择" Then
                            For i As Integer = 0 To Puids.Count - 1
                                Dim uid As Integer = Puids(i)
                                Dim prop_infoes As Collection = ProperInfoList(i)
                                ' Collection has no in-place update, so a key is removed and added
                                ' again. Keys that are absent are not created.
                                If prop_infoes.Contains("Link1_zxgj") Then
                                    prop_infoes.Remove("Link1_zxgj")
                                    prop_infoes.Add(value, "Link1_zxgj")
                                End If
                                If prop_infoes.Contains("Link1_bcgj") Then
                                    prop_infoes.Remove("Link1_bcgj")
                                    prop_infoes.Add("", "Link1_bcgj")
                                End If
                                If prop_infoes.Contains("Link1_hcgj") Then
                                    prop_infoes.Remove("Link1_hcgj")
                                    prop_infoes.Add("", "Link1_hcgj")
                                End If
                                If prop_infoes.Contains("Link1_jj") Then
                                    prop_infoes.Remove("Link1_jj")
                                    prop_infoes.Add("", "Link1_jj")
                                End If
                                ' The database fields are cleared for every instance, even where
                                ' the collection lacked the key.
                                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(uid, "Link1_bcgj", "")
                                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(uid, "Link1_hcgj", "")
                                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(uid, "Link1_jj", "")
                                ' InsChange gets the updated collection. The zxgj database value
                                ' is then written before Save.
                                InsChange(uid, prop_infoes)
                                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(uid, "Link1_zxgj", _zXSteel)
                                Save(uid)
                            Next
                        End If
                    End If
                End If
            End Set
        End Property
        '角筋
        ''' <summary>
        ''' Setting the corner bars clears the full longitudinal value. A round column refuses the
        ''' value and always shows a message box, even when isMesg is off.
        ''' </summary>
        Public Property AngleSteel() As String
            Get
                Return _angleSteel
            End Get
            Set(ByVal value As String)
                ' A "圆形" section refuses all three of corner, B-side and H-side bars before any
                ' checking.
                If JM = "圆形" Then
                    MsgBox("圆柱无法设置角筋。", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
                    Exit Property
                End If
                value = value.ToUpper()
                Dim errorValue As String = ""
                If value <> "" And Not RegexLib.RegexClass.Verify("角筋1", value, errorValue) Then
                    If Not RebarCorrectList.Contains("角筋") Then
                        RebarCorrectList.Add("角筋")
                    End If
                    If TableChangeFrm.isMesg Then
                        MsgBox(errorValue, MsgBoxStyle.OkOnly, "提示")
                        Exit Property
                    Else
                        _angleSteel = value
                    End If
                Else
                    If RebarCorrectList.Contains("角筋") Then
                        RebarCorrectList.Remove("角筋")
                    End If
                    _angleSteel = value
                    ' Any accepted value, empty included, clears the full longitudinal value,
                    ' because the two kinds cannot be used together.
                    If Not String.IsNullOrEmpty(_zXSteel) Then
                        If RebarCorrectList.Contains("全部纵向钢筋") Then
                            RebarCorrectList.Remove("全部纵向钢筋")
                        End If
                        _zXSteel = ""
                    End If

                    ' Unlike ZXSteel, persistence runs here even when the value is empty.
                    If _groupCaption <> "所属楼层重复选择" Then
                        For i As Integer = 0 To Puids.Count - 1
                            Dim uid As Integer = Puids(i)
                            Dim prop_infoes As Collection = ProperInfoList(i)
                            If prop_infoes.Contains("Link1_jj") Then
                                prop_infoes.Remove("Link1_jj")
                                prop_infoes.Add(value, "Link1_jj")
                            End If
                            If prop_infoes.Contains("Link1_zxgj") Then
                                prop_infoes.Remove("Link1_zxgj")
                                prop_infoes.Add("", "Link1_zxgj")
                            End If
                            ' In this setter Save runs before the jj database write, the reverse
                            ' of ZXSteel.
                            InsChange(uid, prop_infoes)
                            Save(uid)
                            RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(uid, "Link1_jj", _angleSteel)
                        Next
                    End If
                End If
            End Set
        End Property
        'B边一侧中部筋
        ''' <summary>
        ''' Same flow as AngleSteel, for Link1_bcgj.
        ''' </summary>
        Public Property BCentralTendon() As String
            Get
                Return _bCentralTendon
            End Get
            Set(ByVal value As String)
                If JM = "圆形" Then
                    MsgBox("圆柱无法设置B边一侧中部筋。", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
                    Exit Property
                End If
                value = value.ToUpper()
                Dim errorValue As String = ""
                ' Checked with the same "角筋1" rule as the corner bars.
                If value <> "" And Not RegexLib.RegexClass.Verify("角筋1", value, errorValue) Then
                    If Not RebarCorrectList.Contains("B边一侧中部筋") Then
                        RebarCorrectList.Add("B边一侧中部筋")
                    End If
                    If TableChangeFrm.isMesg Then
                        MsgBox(errorValue, MsgBoxStyle.OkOnly, "提示")
                        Exit Property
                    Else
                        _bCentralTendon = value
                    End If
                Else
                    If RebarCorrectList.Contains("B边一侧中部筋") Then
                        RebarCorrectList.Remove("B边一侧中部筋")
                    End If
                    _bCentralTendon = value
                    If Not String.IsNullOrEmpty(_zXSteel) Then
                        If RebarCorrectList.Contains("全部纵向钢筋") Then
                            RebarCorrectList.Remove("全部纵向钢筋")
                        End If
                        _zXSteel = ""
                    End If
                    If _groupCaption <> "所属楼层重复选择" Then
                        For i As Integer = 0 To Puids.Count - 1
                            Dim uid As Integer = Puids(i)
                            Dim prop_infoes As Collection = ProperInfoList(i)
                            If prop_infoes.Contains("Link1_bcgj") Then
                                prop_infoes.Remove("Link1_bcgj")
                                prop_infoes.Add(value, "Link1_bcgj")
                            End If
                            If prop_infoes.Contains("Link1_zxgj") Then
                                prop_infoes.Remove("Link1_zxgj")
                                prop_infoes.Add("", "Link1_zxgj")
                            End If
                            ' Same order as AngleSteel: InsChange, Save, then the bcgj database
                            ' write.
                            InsChange(uid, prop_infoes)
                            Save(uid)
                            RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(uid, "Link1_bcgj", _bCentralTendon)
                        Next
                    End If
                End If
            End Set
        End Property
        'H边一侧中部筋
        ''' <summary>
        ''' Same flow as AngleSteel, for Link1_hcgj.
        ''' </summary>
        Public Property HCentralTendon() As String
            Get
                Return _hCentralTendon
            End Get
            Set(ByVal value As String)
                If JM = "圆形" Then
                    MsgBox("圆柱无法设置H边一侧中部筋！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
                    Exit Property
                End If
                value = value.ToUpper()
                Dim errorValue As String = ""
                ' Checked with the same "角筋1" rule as the corner bars.
                If value <> "" And Not RegexLib.RegexClass.Verify("角筋1", value, errorValue) Then
                    If Not RebarCorrectList.Contains("H边一侧中部筋") Then
                        RebarCorrectList.Add("H边一侧中部筋")
                    End If
                    If TableChangeFrm.isMesg Then
                        MsgBox(errorValue, MsgBoxStyle.OkOnly, "提示")
                        Exit Property
                    Else
                        _hCentralTendon = value
                    End If
                Else
                    If RebarCorrectList.Contains("H边一侧中部筋") Then
                        RebarCorrectList.Remove("H边一侧中部筋")
                    End If
                    _hCentralTendon = value
                    If Not String.IsNullOrEmpty(_zXSteel) Then
                        If RebarCorrectList.Contains("全部纵向钢筋") Then
                            RebarCorrectList.Remove("全部纵向钢筋")
                        End If
                        _zXSteel = ""
                    End If
                    If _groupCaption <> "所属楼层重复选择" Then
                        For i As Integer = 0 To Puids.Count - 1
                            Dim uid As Integer = Puids(i)
                            Dim prop_infoes As Collection = ProperInfoList(i)
                            If prop_infoes.Contains("Link1_hcgj") Then
                                prop_infoes.Remove("Link1_hcgj")
                                prop_infoes.Add(value, "Link1_hcgj")
                            End If
                            If prop_infoes.Contains("Link1_zxgj") Then
                                prop_infoes.Remove("Link1_zxgj")
                                prop_infoes.Add("", "Link1_zxgj")
                            End If
                            ' Same order as AngleSteel: InsChange, Save, then the hcgj database
                            ' write.
                            InsChange(uid, prop_infoes)
                            Save(uid)
                            RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(uid, "Link1_hcgj", _hCentralTendon)
                        Next
                    End If
                End If
            End Set
        End Property
        '箍筋配筋
        ''' <summary>
        ''' Validated with the "箍筋" rule and stored under database key "gj".
        ''' </summary>
        Public Property Hooping() As String
            Get
                Return _hooping
            End Get
            Set(ByVal value As String)
                value = value.ToUpper()
                Dim errorValue As String = ""
                ' AndAlso skips the check for empty text, so clearing the stirrups always counts
                ' as valid.
                If value <> "" AndAlso Not RegexLib.RegexClass.Verify("箍筋", value, errorValue) Then
                    If Not RebarCorrectList.Contains("箍筋配筋") Then
                        RebarCorrectList.Add("箍筋配筋")
                    End If
                    If value <> "" Then
                        If TableChangeFrm.isMesg Then
                            MsgBox(errorValue, MsgBoxStyle.OkOnly, "提示")
                            Exit Property
                        Else
                            _hooping = value
                        End If
                    End If
                Else
                    If RebarCorrectList.Contains("箍筋配筋") Then
                        RebarCorrectList.Remove("箍筋配筋")
                    End If
                    _hooping = value
                    If _groupCaption <> "所属楼层重复选择" Then
                        For i As Integer = 0 To Puids.Count - 1
                            Dim uid As Integer = Puids(i)
                            Dim prop_infoes As Collection = ProperInfoList(i)
                            ' The collection is passed unchanged here; the new value goes only
                            ' into the database, under "gj", after Save.
                            InsChange(uid, prop_infoes)
                            Save(uid)
                            RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(uid, "gj", _hooping)
                        Next
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Sets the stirrup type, which GetZs uses to build its lookup key. Setting it may search
        ''' for a stirrup graphic and store the result.
        ''' </summary>
        Public Property TypeSteel() As String
            Get
                Return _typeSteel
            End Get
            Set(ByVal value As String)
                ' A count pair is extracted and written with *, for example "复合箍4X4" becomes
                ' "4*4". GetZs builds its key with this form.
                If System.Text.RegularExpressions.Regex.IsMatch(value, "\d+(×|X|x|\*)\d+") Then
                    Dim rstr As String = System.Text.RegularExpressions.Regex.Match(value, "\d+(×|X|x|\*)\d+").Value
                    rstr = rstr.Replace("X", "*")
                    rstr = rstr.Replace("x", "*")
                    rstr = rstr.Replace("×", "*")
                    value = rstr
                    _typeSteel = value
                    ' The table lookup runs only when no graphic id has been found yet.
                    If GjzsId = 0 Then
                        GetZs()
                    End If
                    '这个地方要考虑到, 构件类型变了，但是拿不到箍筋类型
                    If _groupCaption <> "所属楼层重复选择" AndAlso GjzsId <> 0 Then
                        For i As Integer = 0 To Puids.Count - 1
                            Dim uid As Integer = Puids(i)
                            Dim prop_infoes As Collection = ProperInfoList(i)
                            InsChange(uid, prop_infoes)
                            Save(uid)
                        Next
                        Return
                    End If
                ElseIf System.Text.RegularExpressions.Regex.IsMatch(value, "\d") Then
                    _typeSteel = value
                    If GjzsId = 0 Then
                        GetZs()
                    End If
                    '这个地方要考虑到, 构件类型变了，但是拿不到箍筋类型
                    If _groupCaption <> "所属楼层重复选择" AndAlso GjzsId <> 0 Then
                        For i As Integer = 0 To Puids.Count - 1
                            Dim uid As Integer = Puids(i)
                            Dim prop_infoes As Collection = ProperInfoList(i)
                            InsChange(uid, prop_infoes)
                            Save(uid)
                        Next
                        Return
                    End If
                End If
                ' Reached for text without digits, or when no graphic id was found. GjzsId = 0
                ' also writes 0 into GJZS and HXQZS, and GetZs then searches again from a clean
                ' list.
                _typeSteel = value
                GjzsId = 0
                zzNumberList.Clear()
                GetZs()
            End Set
        End Property
        ''核心区配筋
        ''' <summary>
        ''' Validated with the "核心区箍筋" rule and stored under database key "hxqpj" before Save.
        ''' </summary>
        Public Property KernelStrrl() As String
            Get
                Return _kernelStrrl
            End Get
            Set(ByVal value As String)
                value = value.ToUpper()
                Dim error_Value As String = ""
                ' Core-zone text uses its own "核心区箍筋" rule. Empty text skips the check and counts
                ' as valid.
                If value <> "" AndAlso Not RegexLib.RegexClass.Verify("核心区箍筋", value, error_Value) Then
                    If Not RebarCorrectList.Contains("核心区配筋") Then
                        RebarCorrectList.Add("核心区配筋")
                    End If
                    If value <> "" Then
                        If TableChangeFrm.isMesg Then
                            MsgBox(error_Value, MsgBoxStyle.OkOnly, "提示")
                            Exit Property
                        Else
                            _kernelStrrl = value
                        End If
                    End If
                Else
                    If RebarCorrectList.Contains("核心区配筋") Then
                        RebarCorrectList.Remove("核心区配筋")
                    End If
                    _kernelStrrl = value
                    If _groupCaption <> "所属楼层重复选择" Then
                        For i As Integer = 0 To Puids.Count - 1
                            Dim uid As Integer = Puids(i)
                            Dim prop_infoes As Collection = ProperInfoList(i)
                            InsChange(uid, prop_infoes)
                            ' Here the hxqpj database write comes before Save.
                            RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(uid, "hxqpj", _kernelStrrl)
                            Save(uid)
                        Next
                    End If
                    Hxqzs = KernelStrrl
                End If
            End Set
        End Property
        '箍筋图形ID
        Public Property Hxqzs() As String
            Get
                Return _hxqzs
            End Get
            Set(ByVal value As String)
            End Set
        End Property
        ''组名
        Public Property GroupCaption() As String
            Get
                Return _groupCaption
            End Get
            Set(ByVal value As String)
                _groupCaption = value
            End Set
        End Property
        ''箍筋ID
        Public Property GjzsId() As Integer
            Get
                Return _gjzsId
            End Get
            Set(ByVal value As Integer)
                ' The new id is copied into the GJZS and HXQZS keys of every instance collection,
                ' but only where those keys already exist.
                _gjzsId = value
                For Each propinfos As Collection In ProperInfoList
                    If propinfos.Contains("GJZS") Then
                        propinfos.Remove("GJZS")
                        propinfos.Add(GjzsId, "GJZS")
                    End If
                    If propinfos.Contains("HXQZS") Then
                        propinfos.Remove("HXQZS")
                        propinfos.Add(GjzsId, "HXQZS")
                    End If
                Next
            End Set
        End Property
        ''' <summary>
        ''' Returns value unchanged. Its only effect is to add name to RebarCorrectList when
        ''' non-empty text fails the rule named by key.
        ''' </summary>
        Private Function Verify(ByVal value As String, ByVal key As String, ByVal name As String, ByRef errorValue As String) As String
            If Not String.IsNullOrEmpty(value) Then
                If Not RegexLib.RegexClass.Verify(key, value, errorValue) Then
                    If Not RebarCorrectList.Contains(name) Then
                        RebarCorrectList.Add(name)
                    End If
                End If
            End If
            Return value
        End Function

        ''' <summary>
        ''' Public entry point for recomputing the group caption.
        ''' </summary>
        Public Sub SetGroupCaption()
            GetCaption()
        End Sub
        '获取组名caption
        Private Sub GetCaption()
            ' The first failing test, in this order, picks the caption. For example, a row with
            ' floor and kind set but every rebar field empty gets "缺少配筋信息", even when
            ' RebarCorrectList is not empty.
            If String.IsNullOrEmpty(_floors) Then
                _groupCaption = "未设置所属楼层"
            ElseIf _groupCaption = "所属楼层重复选择" Then
                _groupCaption = "所属楼层重复选择"
                IsCF = True
                Return

            ElseIf String.IsNullOrEmpty(_kind) Then
                _groupCaption = "未设置所属构件"
            ElseIf String.IsNullOrEmpty(_zXSteel) AndAlso String.IsNullOrEmpty(_angleSteel) AndAlso String.IsNullOrEmpty(_bCentralTendon) _
                AndAlso String.IsNullOrEmpty(_hCentralTendon) AndAlso String.IsNullOrEmpty(_hooping) AndAlso String.IsNullOrEmpty(_typeSteel) _
                AndAlso String.IsNullOrEmpty(_kernelStrrl) Then
                _groupCaption = "缺少配筋信息"
            ElseIf RebarCorrectList.Count > 0 Then
                _groupCaption = "配筋信息不满足格式要求"
            ElseIf _gjzsId = 0 Then
                _groupCaption = "箍筋类型未匹配到箍筋图形"
            Else
                _groupCaption = "正确识别到柱配筋"
            End If
            IsCF = False
        End Sub
        Private Sub GetZs()
            ' No element means no section and no area graphic, so nothing can be matched.
            If Elem Is Nothing Then Return
            Dim limbClass As New RebarFunc.LimbGraphClass
            ' The lookup name is the section text and the stirrup type joined by a hyphen. Single
            ' quotes are doubled so the name stays inside the SQL literal.
            Dim basePole As String = RebarFunc.RebarPublicClass.GetSection(m_doc, Elem)
            basePole = basePole & "-" & _typeSteel
            Dim sql As String = "Select *from gj_gjzs_defaultinfo where zsname='" & basePole.Replace("'", "''") & " 'and classtype='柱'"
            Dim ds As DataSet = Nothing
            ' The shared database object is cleared of parameters so that earlier queries do not
            ' leak into this one.
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
            SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, ds, vbNullString)

            Dim trMain() As String = _typeSteel.Split("*")
            Dim list_gj As List(Of String) = trMain.ToList()

            Dim pTopGraId_X As Collection = Nothing
            Dim pTopGraId_Y As Collection = Nothing
            Dim pBottomGraId_X As Collection = Nothing
            Dim pBottomGraId_Y As Collection = Nothing
            ' Each bar string is parsed into a key/value dictionary. Only "GS", used as a bar
            ' count, is read.
            Dim keyValue_ As Dictionary(Of String, String) = RegexLib.RegexClass.GetRebarParam(_angleSteel)
            Dim keyValue_bc As Dictionary(Of String, String) = RegexLib.RegexClass.GetRebarParam(_bCentralTendon)
            Dim keyValue_hc As Dictionary(Of String, String) = RegexLib.RegexClass.GetRebarParam(_hCentralTendon)
            Dim keyValueZx As Dictionary(Of String, String) = RegexLib.RegexClass.GetRebarParam(_zXSteel)
            Dim jjGS As Integer = 0
            ' A missing "GS" leaves the count at 0. Assigning the string to an Integer converts it
            ' because Option Strict is off.
            If keyValue_.ContainsKey("GS") Then
                jjGS = keyValue_("GS")
            End If
            Dim bcgjGs As Integer = 0
            If keyValue_bc.ContainsKey("GS") Then
                bcgjGs = keyValue_bc("GS")
            End If
            Dim hcgjGs As Integer = 0
            If keyValue_hc.ContainsKey("GS") Then
                hcgjGs = keyValue_hc("GS")
            End If
            Dim zxgjGs As Integer = 0
            If keyValueZx.ContainsKey("GS") Then
                zxgjGs = keyValueZx("GS")
            End If
            ' The candidate list is rebuilt on every call, so results from an earlier type are
            ' dropped.
            zzNumberList.Clear()
            For Each row As DataRow In ds.Tables(0).Rows
                Dim id As Integer = CInt(row("id"))
                Dim graphy As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetPoleBottomAreaGraphy(m_doc, m_doc.Application, Elem)
                ' GetObjPt fills the four point collections for this graphic id against the
                ' element's bottom-area graphic.
                limbClass.GetObjPt(id, graphy, pTopGraId_X, pTopGraId_Y, pBottomGraId_X, pBottomGraId_Y, True)
                ' For a rectangular section with full bars, the bottom Y count must equal that
                ' count. Otherwise the top X and Y counts must be twice the B-side and H-side
                ' counts, and the bottom X count must equal the corner count. For example, corners
                ' 4, B-side 2 and H-side 3 require 4, 6 and 4.
                If basePole.Contains("矩形") Then
                    If zxgjGs > 0 Then
                        If pBottomGraId_Y.Count <> zxgjGs Then
                            Continue For
                        End If
                    Else
                        If pTopGraId_X.Count <> bcgjGs * 2 OrElse pTopGraId_Y.Count <> hcgjGs * 2 OrElse pBottomGraId_X.Count <> jjGS Then
                            Continue For
                        End If
                    End If
                Else
                    ' Other sections compare only the full longitudinal count with the bottom Y
                    ' points.
                    If zxgjGs <> pBottomGraId_Y.Count Then
                        Continue For
                    End If
                End If
                zzNumberList.Add(id)
            Next
            ' The first matching row wins. Only a "矩形" section re-saves, and only for the first
            ' instance.
            If zzNumberList.Count > 0 Then
                If JM = "矩形" Then
                    ReSaveIns(m_doc, Puids(0), zzNumberList(0), Elem, ProperInfoList(0), True, False)
                End If
                ' Assigning through the property copies the id into GJZS and HXQZS of every
                ' instance collection.
                GjzsId = zzNumberList.Item(0)
            End If
        End Sub
    End Class
End Class
