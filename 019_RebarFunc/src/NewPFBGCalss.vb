' Holds the editable reinforcement text for one span of a girder or beam, or for the reference
' span marked "基准", and keeps it in step with the gj_ins_slab table and the element's property
' items. The first constructor builds a span from a GirderFKModel row and its neighbour info. The
' second builds the reference span directly from the element's property collection. Most setters
' normalize the typed text, validate it through NewVerifyGirderSteel, and then persist it:
' ordinary spans rewrite their whole row through UpdateFkData, while the reference span writes
' single items through UpDateIns_cpt_item_rebar_propertyValue. Changing bar text re-runs the
' stirrup-leg check in GetGirderGjzs, which can reset stored leg ids and warn the user. When
' _isEdit is 1, setters skip validation and store values as given.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports DataStructureLib
Imports RebarEngine
Imports RebarEngine.BeamCheckClass
Imports RebarEngine.CommonUnitClass
Imports RebarEngine.SqlRebarData
Imports RegexLib
Imports RegexLib.CommonFunction
Imports RegexLib.RegexClass
Imports RevitLib.RevitDBOClass
Imports RevitTranCxSolid
Imports SqlDbOperating.DBOperationClass
Imports SqlDbOperating.SqlPublicModule
Imports Brushes = System.Drawing.Brushes
Imports Color = System.Drawing.Color
Imports Control = System.Windows.Forms.Control
Imports Font = System.Drawing.Font
Imports Rectangle = System.Drawing.Rectangle
Imports Size = System.Drawing.Size

''' <summary>
''' Fields default to empty strings, so the setters' comparisons against the old value also work on
''' an instance made with the parameterless constructor.
''' </summary>
<System.Serializable()>
Public Class NewPFBGCalss


    '检查钢筋输入服务
    Public gInfo As NewGriderInfo = Nothing

    ''' <summary>
    ''' Filled from gInfo.Obj.element.Name or from insEle.Name, depending on the constructor.
    ''' </summary>
    Public _eleName As String = "" '构件名称

    ''' <summary>
    ''' Rebar-engine instance of this span. GetDefaultTiepiece casts it to DB.CInstanceGirder, so it
    ''' must be of that type whenever a tie default is computed, or the cast throws.
    ''' </summary>
    Private CElem As DB.CInstance

    ''' <summary>
    ''' Holds "基准" for the reference span, or the span number text computed in the constructor. Many
    ''' setters branch on this exact value.
    ''' </summary>
    Private _ks As String = ""      '跨数
    Private _kh As String = "" '跨号
    Private _leftsteel As String = "" '左筋
    Private _centersteel As String = "" '中筋
    Private _rightsteel As String = "" '右筋
    Private _bottomsteel As String = "" '底筋
    Private _sidesteel As String = "" '侧面筋
    Private _tiepiece As String = "" '侧面筋
    ''' <summary>
    ''' Set once Hooppj changes on a non-reference span. From then on, UpdateFkData adds the 是否更新箍筋
    ''' column to its UPDATE; nothing in this class clears it.
    ''' </summary>
    Public IsUpdataHooppj As Boolean = False
    Private _hooppj As String = "" '箍筋排距
    ''' <summary>
    ''' Leg id as text. Values above 10 are looked up as database leg-layout ids, 1 to 10 are plain
    ''' counts, and an empty value lets GetGirderGjzs fall back to the reference 上部加强筋 item.
    ''' </summary>
    Private _limbid As String = ""
    Public _limbnum As String = "" '肢数
    ''' <summary>
    ''' Left override of the leg id. It stays empty when it matches _limbid, so only real
    ''' differences are stored.
    ''' </summary>
    Private _leftlimbid As String = ""
    Public _leftlimbnum As String = "" '左肢数
    ''' <summary>
    ''' Right override of the leg id, kept empty on the same rule as the left one.
    ''' </summary>
    Private _rightlimbid As String = ""
    Public _rightlimbnum As String = "" '右肢数
    Private _leftencryptlentgh As String = "" '左加密长度
    Private _rightencryptlength As String = "" '右加密长度
    Private _leftencryptpj As String = "" '左加密排距
    Private _rightencryptpj As String = "" '右加密排距
    Private _secondwidth As String = "" '次箍宽度
    Private _additionhoop As String = "" '附加箍筋
    Private _hangsteel As String = "" '吊筋
    Private _ysteellen As String = "" '腰筋长度
    Private _ysteelhight As String = "" '腰筋轴向间距
    Private _addsteel As String = "" '附加筋
    Private _addhoop As String = "" 'addhoop
    Private _jzUp As String = "" '上部加强筋
    Private _jzDown As String = "" '下部加强筋
    Private _jzSide As String = "" '加强筋侧面筋
    ''' <summary>
    ''' Row key in gj_ins_slab, used in the where clause of every UPDATE this class issues.
    ''' </summary>
    Private _id As String = "" 'id
    Private _fid As String = ""
    Private _leftEleid As Integer = 0
    Private _rightEleid As Integer = 0
    Private _typeName As String = ""
    Private _objebt As Integer = 0
    ''' <summary>
    ''' Element Pubid; it is the key UpDateIns_cpt_item_rebar_propertyValue uses when the reference
    ''' span writes its property items.
    ''' </summary>
    Private _pubid As Integer


    Private _eleIns As Element
    ''' <summary>
    ''' Reference side-bar text. Spacing and tie logic use it as a fallback when this span's own
    ''' _sidesteel is empty.
    ''' </summary>
    Private _jzSideValue As String

    ''' <summary>
    ''' Written to the rightType column by UpdateFkData and reset to 0 whenever Sidesteel accepts a
    ''' new value.
    ''' </summary>
    Private _sideUpdate As String
    ''' <summary>
    ''' When 1, setters store values without validation or leg re-checks, and GetFk returns the
    ''' original model unchanged.
    ''' </summary>
    Private _isEdit As Integer = 0
    ''' <summary>
    ''' The element's property items, keyed by names such as 上部加强筋, 下部加强筋, 箍筋, 侧面筋 and 加强筋侧面筋. Leg
    ''' and bar fallbacks read from it.
    ''' </summary>
    Private _jzColValue As Collection
    <Browsable(False)>
    Private doc As Document = Nothing
    ''' <summary>
    ''' Row model passed to the first constructor; GetFk hands it back as-is in edit mode.
    ''' </summary>
    Private FKModel As GirderFKModel


    ''' <summary>
    ''' When the second constructor finds one of these values in the 上部加强筋 item, it keeps the raw
    ''' text as the leg name and leaves _limbid unset instead of looking up a name.
    ''' </summary>
    Private defaultGjzsList As List(Of String) = "4501,4502,4503,4504,4505,4506,4507,4508,5901,5902,5903,5904,5905,5906,5907,5908,5909".Split(",").ToList

    ''' <summary>
    ''' Normalizes text in place. Nothing becomes empty, trailing spaces are dropped, the text is
    ''' upper-cased, Φ becomes C and the full-width plus becomes ASCII. Upper-casing runs first, so
    ''' a lowercase φ is also caught: "2φ20＋2Φ18  " becomes "2C20+2C18".
    ''' </summary>
    Private Sub FormatString(ByRef value As String)
        If String.IsNullOrEmpty(value) Then
            value = ""
        End If
        value = value.TrimEnd
        value = value.ToUpper
        value = value.Replace("Φ","C")
        value = value.Replace("＋","+")
    End Sub

    ''' <summary>
    ''' Returns NewVerifyGirderSteel's verdict for the text; the key is a property name that selects
    ''' the rule applied.
    ''' </summary>
    Public Function ckGriderSteel(newvalue As String, key As String) As Boolean
        If NewVerifyGirderSteel(newvalue, key, True) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property EleName As String
        Get
            Return _eleName
        End Get

    End Property
    ''' <summary>
    ''' 跨数
    ''' </summary>
    ''' <returns></returns>
    <Browsable(False)>
    Public ReadOnly Property Ks As String
        Get
            Return _ks
        End Get

    End Property
    ''' <summary>
    ''' Only trims trailing spaces. There is no validation and no database write.
    ''' </summary>
    Public Property Kh As String
        Get
            Return _kh
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            value = value.TrimEnd
            _kh = value
        End Set
    End Property

    ''' <summary>
    ''' Shared setter pattern: normalize, return early on unchanged text so retyping the same value
    ''' neither warns nor writes, validate, store, then rewrite the whole row.
    ''' </summary>
    Public Property Leftsteel As String
        Get
            Return _leftsteel
        End Get
        Set(ByVal value As String)
            Call FormatString(value)

            If value = _leftsteel Then
                Exit Property
            End If
            If ckGriderSteel(value, NameOf(Leftsteel)) Then
                _leftsteel = value
                UpdateFkData(Me)
            End If
        End Set

    End Property

    ''' <summary>
    ''' In edit mode the text is stored without validation, because the upper and lower bars may
    ''' legitimately be empty there. Otherwise the leg re-check in UpdateCenterSteel runs.
    ''' </summary>
    Public Property Centersteel As String
        Get
            Return _centersteel
        End Get
        Set(ByVal value As String)
            Call FormatString(value)

            If value = _centersteel Then
                Exit Property
            End If

            If _isEdit = 1 Then
                '整体安装时原本的上下部钢筋可为空
                _centersteel = value
                UpdateFkData(Me)
            Else
                Call UpdateCenterSteel(value)

            End If

        End Set
    End Property

    ''' <summary>
    ''' After validation, re-checks the main, left and right leg ids against the new centre text.
    ''' Ids that no longer fit are reset, and the user is told before the text is stored.
    ''' </summary>
    Private Sub UpdateCenterSteel(value As String)
        If ckGriderSteel(value, NameOf(Centersteel)) Then
            Dim limbNum1 As Integer = 0
            Dim isUpdateGjzs As Boolean = False

            Dim isLeftUpdate As Boolean = True
            Dim isRightUpdate As Boolean = True

            Dim leftLimbNum1 As Integer = 0
            Dim rightLimbNum1 As Integer = 0
            If _typeName = "梁" Then
                ' For 梁 the centre text plays the lower-bar role, so it goes in as xbValue with
                ' caseIndex 2. GetGirderGjzs then fills the upper side from Bottomsteel or the
                ' reference values.
                isUpdateGjzs = GetGirderGjzs(Me, False, LimbId, "", value, limbNum1, 2)
                isLeftUpdate = isUpdateGjzs
                isRightUpdate = isUpdateGjzs

                ' Left and right overrides are checked only when present; otherwise they share the
                ' main result.
                If LeftLimbId.Length > 0 Then
                    isLeftUpdate = GetGirderGjzs(Me, False, LeftLimbId, "", value, leftLimbNum1, 2)
                End If
                If RightLimbId.Length > 0 Then
                    isRightUpdate = GetGirderGjzs(Me, False, RightLimbId, "", value, rightLimbNum1, 2)
                End If
            Else
                ' For other types the centre text is the upper bar, passed as sbValue with
                ' caseIndex 1.
                isUpdateGjzs = GetGirderGjzs(Me, False, LimbId, value, "", limbNum1, 1)
                isLeftUpdate = isUpdateGjzs
                isRightUpdate = isUpdateGjzs

                If LeftLimbId.Length > 0 Then
                    isLeftUpdate = GetGirderGjzs(Me, False, LeftLimbId, value, "", leftLimbNum1, 1)

                End If
                If RightLimbId.Length > 0 Then
                    isRightUpdate = GetGirderGjzs(Me, False, RightLimbId, value, "", rightLimbNum1, 1)
                End If

            End If


            Dim msg As String = ""

            ' A failed main check leaves 16 in limbNum1, which becomes the new _limbid. The
            ' warning text is skipped when LimbId is "4480", but the id is still replaced.
            If Not isUpdateGjzs Then
                If LimbId <> "4480" Then
                    msg = "下部钢筋"
                End If
                _limbid = limbNum1
            End If

            ' When no left override exists, isLeftUpdate copies the main result and leftLimbNum1
            ' stays 0. The override is therefore cleared only when its own check failed.
            If Not isLeftUpdate Then

                If leftLimbNum1 > 0 Then
                    If msg.Length > 0 Then
                        msg += "、"
                    Else
                        msg = "、"
                    End If
                    _leftlimbid = ""
                End If
            End If
            ' Mirrors the left case for the right override.
            If Not isRightUpdate Then
                If rightLimbNum1 > 0 Then
                    If msg.Length > 0 Then
                        msg += "、"
                    Else
                        msg = "、"
                    End If
                    _rightlimbid = ""
                End If
            End If
            ' One message covers every leg id that changed above.
            If msg.Length > 0 Then
                MsgBox("下部钢筋输入不符合规范，导致" & msg & "肢数发生变化，请修改" & msg & "肢数。", MsgBoxStyle.Information, "提示")
            End If
            ' Centersteel still returns the previous text here, because _centersteel is assigned
            ' below. If both bar fields are empty and the leg id equals the reference 上部加强筋 item,
            ' the span drops its own id and inherits the reference.
            If Centersteel = "" AndAlso Bottomsteel = "" AndAlso LimbId.Length > 0 AndAlso JzColValue("上部加强筋").Equals(LimbId) Then
                _limbid = ""
            End If

            ' The text is stored only after all leg resets, so UpdateFkData writes the reset ids
            ' and the new text together.
            _centersteel = value
            UpdateFkData(Me)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Leftsteel, storing into _rightsteel.
    ''' </summary>
    Public Property Rightsteel As String
        Get
            Return _rightsteel
        End Get
        Set(ByVal value As String)
            Call FormatString(value)

            If value = _rightsteel Then
                Exit Property
            End If
            If ckGriderSteel(value, NameOf(Leftsteel)) Then
                _rightsteel = value
                UpdateFkData(Me)
            End If
        End Set

    End Property


    ''' <summary>
    ''' 判断过加强筋是否发生肢数变化
    ''' </summary>
    ''' <returns></returns>
    Public Function GetGirderGjzs(ByVal data As NewPFBGCalss,
                                   ByVal isJz As Boolean,
                                   ByVal gjzsValue As String,
    Optional ByVal sbValue As String = "",
                                   Optional ByVal xbValue As String = "",
                                   Optional ByRef gjid As Integer = 0,
                                   Optional ByVal caseIndex As Integer = 0
                                   ) As Boolean


        ' Resolves an upper (sb) and lower (xb) bar text and a leg setting, then asks
        ' CheckGirderNegative1 whether they fit. gjid receives the id used, or 16 on failure.
        Dim sbColVale As String = "上部加强筋"
        Dim xbColVale As String = "下部加强筋"
        '1.判断加强筋
        If sbValue Is Nothing OrElse sbValue = "" Then
            ' caseIndex 1 marks sbValue as the value being set, so an emptied new value is not
            ' refilled from the field it replaces. With isJz True, the span's own fields are
            ' skipped and only reference values are used.
            If caseIndex <> 1 AndAlso Not isJz Then
                sbValue = data.Centersteel
                ' For 梁 the roles swap: the upper bar is Bottomsteel and the lower bar is
                ' Centersteel.
                If data._typeName = "梁" Then
                    sbValue = data.Bottomsteel
                End If
            End If

            ' Still empty: the reference span uses its own Jz text, and any other span falls back
            ' to the reference property items.
            If sbValue = "" Then
                If data.Ks = "基准" AndAlso caseIndex <> 1 Then
                    sbValue = data._jzUp
                    If data._typeName = "梁" Then
                        sbValue = data.JzDown
                    End If
                ElseIf Not data._jzColValue Is Nothing AndAlso data._jzColValue.Contains(sbColVale) Then
                    sbValue = data._jzColValue(sbColVale)
                End If
            End If

        End If
        ' Mirrors the upper resolution for the lower bar, with caseIndex 2 protecting a
        ' caller-supplied lower value.
        If xbValue Is Nothing OrElse xbValue = "" Then
            If caseIndex <> 2 AndAlso Not isJz Then
                xbValue = data.Bottomsteel
                If data._typeName = "梁" Then
                    xbValue = data.Centersteel
                End If
            End If


            If xbValue = "" Then
                If data.Ks = "基准" AndAlso caseIndex <> 2 Then
                    xbValue = data._jzDown
                    If data._typeName = "梁" Then
                        xbValue = data.JzUp
                    End If
                ElseIf Not data._jzColValue Is Nothing AndAlso data._jzColValue.Contains(xbColVale) Then
                    xbValue = data._jzColValue(xbColVale)
                End If
            End If

        End If
        '2.判断过加强筋如果通长
        If gjzsValue Is Nothing OrElse gjzsValue = "" OrElse gjzsValue = "通长" Then

            ' On a non-reference span, an empty or "通长" leg setting is replaced by a numeric
            ' reference 上部加强筋 item: its id goes to gjid and its upper-cased name to gjzsValue.
            If data.Ks <> "基准" Then
                If Not data._jzColValue Is Nothing Then
                    If data._jzColValue.Contains("上部加强筋") Then
                        Dim jzcol_gjzs As String = data._jzColValue("上部加强筋")
                        If Not jzcol_gjzs Is Nothing AndAlso jzcol_gjzs <> "" Then
                            If IsNumeric(jzcol_gjzs) Then
                                gjid = CInt(jzcol_gjzs)
                                gjzsValue = SqlRebarData.GetzsNamebyhexzsid(CInt(jzcol_gjzs)).ToUpper
                            End If
                        End If

                    End If
                End If
            End If


        End If
        ' Nothing to check: the leg setting counts as valid and gjid is left untouched.
        If gjzsValue = "" Then
            Return True
        End If
        Dim updateOk As Boolean = False
        ' Leg text that is not numeric skips both branches, so updateOk stays False and the call
        ' fails.
        If IsNumeric(gjzsValue) Then

            ' A count such as "4" is checked with the incoming gjid and "4" as the name. A value
            ' such as "12" sets gjid to 12 and is checked with the name looked up for that id.
            If CInt(gjzsValue) <= 10 Then
                updateOk = CheckGirderNegative1(sbValue, xbValue, gjid, gjzsValue)
            Else
                gjid = CInt(gjzsValue)
                Dim tzsname = GetzsNamebygjid(gjid)
                updateOk = CheckGirderNegative1(sbValue, xbValue, gjzsValue, tzsname)
            End If
        End If

        ' Callers store this 16 as the replacement leg id whenever the check fails.
        If Not updateOk Then
            gjid = 16
        End If


        Return updateOk
    End Function

    Public Function BeamIsUpdateGjzs(ByVal data As NewPFBGCalss, limbNumText As String, ByRef gjzsId As Integer, Optional ByVal caseIndex As Integer = 0) As Boolean


        ' Finds a leg-layout id for a plain count from 1 to 10 that fits the current bars. isJz
        ' makes the reference span read only its Jz text.
        Dim isJz As Boolean = False
        If data.Ks = "基准" Then
            isJz = True
        End If
        Dim sbColVale As String = "上部加强筋"
        Dim xbColVale As String = "下部加强筋"
        ' Both sides start empty, so the same resolution as GetGirderGjzs always runs here, with
        ' no caller-supplied value.
        Dim sbValue As String = ""
        Dim xbValue As String = ""


        '1.判断加强筋
        If sbValue Is Nothing OrElse sbValue = "" Then
            If caseIndex <> 1 AndAlso Not isJz Then
                sbValue = data.Centersteel
                If data._typeName = "梁" Then
                    sbValue = data.Bottomsteel
                End If
            End If

            If sbValue = "" Then
                If data.Ks = "基准" AndAlso caseIndex <> 1 Then
                    sbValue = data._jzUp
                    If data._typeName = "梁" Then
                        sbValue = data.JzDown
                    End If
                ElseIf Not data._jzColValue Is Nothing AndAlso data._jzColValue.Contains(sbColVale) Then
                    sbValue = data._jzColValue(sbColVale)
                End If
            End If

        End If
        If xbValue Is Nothing OrElse xbValue = "" Then
            If caseIndex <> 2 AndAlso Not isJz Then
                xbValue = data.Bottomsteel
                If data._typeName = "梁" Then
                    xbValue = data.Centersteel
                End If
            End If


            If xbValue = "" Then
                If data.Ks = "基准" AndAlso caseIndex <> 2 Then
                    xbValue = data._jzDown
                    If data._typeName = "梁" Then
                        xbValue = data.JzUp
                    End If
                ElseIf Not data._jzColValue Is Nothing AndAlso data._jzColValue.Contains(xbColVale) Then
                    xbValue = data._jzColValue(xbColVale)
                End If
            End If

        End If


        Dim isUpdate As Boolean = False
        ' Candidate ids are those whose 主筋 name is "φ" plus the count; for "4" the lookup name is
        ' "φ4".
        Dim gjids As Integer() = GetLimbIdsByName("φ" & limbNumText, "主筋")
        ' Reset first, so the caller gets 0 when no candidate fits.
        gjzsId = 0

        If Not gjids Is Nothing AndAlso gjids.Count > 0 Then
            ' The first candidate in query-row order that CheckGirderNegative1 accepts wins, and
            ' the loop stops there.
            For Each gjid In gjids
                Dim updateOk As Boolean = CheckGirderNegative1(sbValue, xbValue, gjid, limbNumText)

                If updateOk Then
                    isUpdate = True
                    gjzsId = gjid

                    Exit For
                End If
            Next

        End If

        Return isUpdate
    End Function

    Public Function GetLimbIdsByName(zsName As String, classType As String) As Integer()

        ' Stays Nothing rather than an empty array when no row matches, so callers test for
        ' Nothing before counting.
        Dim gjids As Integer() = Nothing
        Dim sql As String = "select Hexzsid from gj_zs_list_base where zsname=@zsname and classname=@classType and not Hexzsid is null "

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(zsName, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(classType, Nothing, Nothing, Nothing)

        Dim ds As DataSet = Nothing
        g_db.QueryInterfacePara(sql, ds, "")
        ' A failed or empty query returns Nothing, the same result as no matching names.
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return gjids


        End If
        ' The SQL already excludes null Hexzsid, so CInt sees only stored values. The array grows
        ' by one slot per row: the first row creates one element, and each later row adds one with
        ' ReDim Preserve.
        For rowIndex As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim gjid = CInt(ds.Tables(0).Rows(rowIndex)(0))
            If gjids Is Nothing Then
                ReDim gjids(0)
            Else
                ReDim Preserve gjids(gjids.Length)
            End If
            gjids(gjids.Length - 1) = gjid

        Next

        Return gjids
    End Function


    Public Property Bottomsteel As String
        Get
            Return _bottomsteel
        End Get
        Set(ByVal value As String)
            Call FormatString(value)

            ' Same early exit on unchanged text as the other bar setters.
            If value = _bottomsteel Then
                Exit Property
            End If
            ' In edit mode the text is stored unvalidated, mirroring Centersteel.
            If _isEdit = 1 Then
                _bottomsteel = value
                UpdateFkData(Me)
            Else
                Call UpdateBottomSteel(value)
            End If


        End Set

    End Property

    ''' <summary>
    ''' Mirror of UpdateCenterSteel with the roles reversed: for 梁 the bottom text is the upper bar
    ''' (caseIndex 1), for other types it is the lower bar (caseIndex 2).
    ''' </summary>
    Private Sub UpdateBottomSteel(value As String)
        If ckGriderSteel(value, NameOf(Bottomsteel)) Then


            Dim limbNum1 As Integer = 0
            Dim isUpdateGjzs As Boolean = False
            Dim isLeftUpdate As Boolean = True
            Dim isRightUpdate As Boolean = True

            Dim leftLimbNum1 As Integer = 0
            Dim rightLimbNum1 As Integer = 0
            If _typeName = "梁" Then
                isUpdateGjzs = GetGirderGjzs(Me, False, LimbId, value, "", limbNum1, 1)
                isLeftUpdate = isUpdateGjzs
                isRightUpdate = isUpdateGjzs

                If LeftLimbId.Length > 0 Then
                    isLeftUpdate = GetGirderGjzs(Me, False, LeftLimbId, value, "", leftLimbNum1, 1)
                End If
                If RightLimbId.Length > 0 Then
                    isRightUpdate = GetGirderGjzs(Me, False, RightLimbId, value, "", rightLimbNum1, 1)
                End If
            Else
                isUpdateGjzs = GetGirderGjzs(Me, False, LimbId, "", value, limbNum1, 2)
                isLeftUpdate = isUpdateGjzs
                isRightUpdate = isUpdateGjzs

                If LeftLimbId.Length > 0 Then
                    isLeftUpdate = GetGirderGjzs(Me, False, LeftLimbId, "", value, leftLimbNum1, 2)
                End If
                If RightLimbId.Length > 0 Then
                    isRightUpdate = GetGirderGjzs(Me, False, RightLimbId, "", value, rightLimbNum1, 2)
                End If

            End If


            Dim msg As String = ""

            ' A failed main check stores 16 as the new _limbid; the message is suppressed only for
            ' "4480".
            If Not isUpdateGjzs Then
                If LimbId <> "4480" Then
                    msg = "下部钢筋"
                End If
                _limbid = limbNum1
            End If

            ' Overrides are cleared only when their own check ran and failed, which is signalled
            ' by a nonzero id.
            If Not isLeftUpdate Then

                If leftLimbNum1 > 0 Then
                    If msg.Length > 0 Then
                        msg += "、"
                    Else
                        msg = "、"
                    End If
                    _leftlimbid = ""
                End If
            End If
            If Not isRightUpdate Then
                If rightLimbNum1 > 0 Then
                    If msg.Length > 0 Then
                        msg += "、"
                    Else
                        msg = "、"
                    End If
                    _rightlimbid = ""
                End If
            End If
            If msg.Length > 0 Then
                MsgBox("下部钢筋输入不符合规范，导致" & msg & "肢数发生变化，请修改" & msg & "肢数。", MsgBoxStyle.Information, "提示")
            End If
            ' Bottomsteel still returns the previous text at this point. The span inherits the
            ' reference leg id when both bar fields are empty and its id matches the reference
            ' item.
            If Centersteel = "" AndAlso Bottomsteel = "" AndAlso LimbId.Length > 0 AndAlso JzColValue("上部加强筋").Equals(LimbId) Then
                _limbid = ""
            End If

            _bottomsteel = value
            UpdateFkData(Me)
        End If
    End Sub

    Public Property Sidesteel As String
        Get
            Return _sidesteel
        End Get
        Set(ByVal value As String)
            Call FormatString(value)
            ' Full-width semicolons become ASCII, so separators compare equal to the ";" the
            ' tie-text tests look for.
            value = value.Replace("；", ";")
            If value = _sidesteel Then
                Exit Property
            End If
            ' In edit mode the side bars may be empty, so the value is stored and persisted
            ' without the check.
            If _isEdit = 1 Then
                '整体安装时原本的侧面筋可为空
                _sidesteel = value
                UpdateFkData(Me)
            Else
                ' FormatSideSteelValue reshapes the text before validation, so the check and the
                ' stored value both see the reshaped form.
                value = ExpressValueUtility.FormatSideSteelValue(value)
                If ckGriderSteel(value, NameOf(Sidesteel)) Then
                    _sidesteel = value

                    ' Tie text is regenerated only when it is empty or holds both "＋" and ";".
                    ' Typed text cannot take that form here, because FormatString has already
                    ' turned a typed full-width plus into "+".
                    If value <> "" AndAlso (_tiepiece = "" OrElse _tiepiece.Contains("＋") And _tiepiece.Contains(";")) Then
                        _tiepiece = GetDefaultTiepiece(_eleIns, Hooppj, value, doc)
                    End If
                    ' Clearing this makes the next row write store 0 in rightType.
                    _sideUpdate = 0
                    UpdateFkData(Me)
                End If
            End If
        End Set

    End Property

    Public Property Tiepiece As String
        Get
            Return _tiepiece
        End Get
        Set(ByVal value As String)
            Call FormatString(value)
            ' Same semicolon mapping as Sidesteel, applied before the unchanged-value test.
            value = value.Replace("；", ";")
            If value = _tiepiece Then
                Exit Property
            End If
            ' In edit mode the text is stored as given; the reference span has no row of its own,
            ' so only other spans are persisted.
            If _isEdit = 1 Then
                '整体安装时原本的侧面筋可为空
                _tiepiece = value
                If _ks <> "基准" Then
                    UpdateFkData(Me)
                End If

            Else
                ' Text that starts with "＋" and ends with ";" is kept without validation or any
                ' write.
                If value.Contains("＋") AndAlso value.Contains(";") AndAlso value.IndexOf("＋") = 0 AndAlso value.LastIndexOf(";") = value.Length - 1 Then
                    _tiepiece = value
                    Exit Property
                End If
                ' The reference span keeps its tie text in the 侧面筋 property item; other spans
                ' rewrite their row.
                If _ks = "基准" Then
                    If ckTiePiece(value) Then
                        _tiepiece = value
                        UpDateIns_cpt_item_rebar_propertyValue(_pubid, "侧面筋", value)
                    End If
                Else
                    If ckTiePiece(value) Then
                        _tiepiece = value
                        UpdateFkData(Me)
                    End If
                End If
            End If


        End Set

    End Property

    ''' <summary>
    ''' Validates tie text under the Tiepiece key.
    ''' </summary>
    Public Function ckTiePiece(newvalue As String) As Boolean
        Return ckGriderSteel(newvalue, NameOf(Tiepiece))
    End Function
    Public Property Hooppj As String
        Get
            Return _hooppj
        End Get
        Set(ByVal value As String)

            ' Full-width semicolons are mapped before FormatString, so the unchanged test compares
            ' normalized text.
            value = Replace(value, "；", ";")
            Call FormatString(value)
            If value = _hooppj Then
                Exit Property
            End If
            ' In edit mode the spacing is stored unchecked and flagged for the row's 是否更新箍筋
            ' column, except on the reference span.
            If _isEdit = 1 Then
                '整体安装时原本的箍筋排距可为空
                _hooppj = value
                If _ks <> "基准" Then
                    IsUpdataHooppj = True
                    UpdateFkData(Me)
                End If
            Else
                ' The reference span writes the spacing to its 箍筋 property item; other spans set
                ' the flag and rewrite their row.
                If _ks = "基准" Then
                    If ckHoopPj(value) Then
                        _hooppj = value
                        UpDateIns_cpt_item_rebar_propertyValue(_pubid, "箍筋", value)
                    End If
                Else
                    If ckHoopPj(value) Then
                        IsUpdataHooppj = True
                        _hooppj = value
                        UpdateFkData(Me)
                    End If
                End If
                ' This block runs whether or not the check passed. The span's side bars are used,
                ' or the reference side bars when its own are empty.
                Dim sideValue As String = _sidesteel

                If sideValue = "" Then
                    sideValue = _jzSideValue
                End If
                ' GetDefaultTiepiece builds from _hooppj, which holds the new spacing only if the
                ' check above accepted it. Empty or generated tie text is refreshed, and an empty
                ' spacing always recomputes.
                If value <> "" AndAlso (_tiepiece = "" OrElse _tiepiece.Contains("＋") And _tiepiece.Contains(";")) Then
                    _tiepiece = GetDefaultTiepiece(_eleIns, value, sideValue, doc)
                ElseIf value = "" Then
                    _tiepiece = GetDefaultTiepiece(_eleIns, value, sideValue, doc)
                End If
                ' The reference span stores "" in 侧面筋 for empty or generated tie text, so only
                ' user-entered tie text is persisted there.
                If _ks = "基准" Then
                    If _tiepiece = "" OrElse _tiepiece.Contains("＋") And _tiepiece.Contains(";") Then
                        UpDateIns_cpt_item_rebar_propertyValue(_pubid, "侧面筋", "")

                    Else
                        UpDateIns_cpt_item_rebar_propertyValue(_pubid, "侧面筋", _tiepiece)
                    End If
                End If

            End If

        End Set

    End Property

    ''' <summary>
    ''' Validates spacing text under the Hooppj key.
    ''' </summary>
    Public Function ckHoopPj(newValue As String) As Boolean
        Return ckGriderSteel(newValue, NameOf(Hooppj))
    End Function


    ''' <summary>
    ''' Builds tie text from the stored _hooppj and the given side bars through the girder's
    ''' StructuralLljInfo. It needs CElem to be a DB.CInstanceGirder, or the cast throws.
    ''' </summary>
    Public Function GetDefaultTiepiece(ele As Element, value As String, sideValue As String, m_doc As Document) As String

        Return CType(CElem, DB.CInstanceGirder).StructuralLljInfo(_hooppj, sideValue)
    End Function

    Public Property LimbId As String
        Get
            Return _limbid
        End Get
        Set(ByVal value As String)
            ' A raw setter: only trims trailing spaces, with no validation, leg check or database
            ' write.
            If value Is Nothing Then value = ""
            value = value.TrimEnd
            _limbid = value

        End Set

    End Property

    ''' <summary>
    ''' Validates a typed leg value and resolves it to an id (limbnumId) and display text
    ''' (limValue). It returns False after showing a message when the value is rejected.
    ''' </summary>
    Public Function SetLimbnumValue(value As String, ByRef limbnumId As Integer, ByRef limValue As String) As Boolean

        If value Is Nothing Then
            Return False
        End If
        ' A leading "φ" is dropped, so "φ4" and "4" are treated alike.
        value = value.Replace("φ", "")
        ' Rejects empty, non-numeric and fractional input: "4.5" converts to 4, which differs from
        ' 4.5, so it is refused.
        If value = "" OrElse Not IsNumeric(value) OrElse CInt(value) <> value Then
            MsgBox("请输入正确的肢数！", MsgBoxStyle.Information, "提示")
            Return False
        End If
        Dim doUpdateGjzs As Boolean = False

        ' On the reference span, GetGirderGjzs is told to ignore the span's own bar fields.
        If Ks = "基准" Then
            doUpdateGjzs = True
        End If
        ' Values above 10 must name a known layout id; the id is kept and its name becomes the
        ' display text.
        If CInt(value) > 10 Then
            Dim limName = SqlRebarData.GetzsNamebyhexzsid(value)
            If limName Is Nothing OrElse limName.Length = 0 Then
                MsgBox("请输入正确的肢数！", MsgBoxStyle.Information, "提示")

                Return False
            Else

                If Not GetGirderGjzs(Me, doUpdateGjzs, value, "", "", CInt(value)) Then
                    MsgBox("下部钢筋不符合规范,导致肢数发生变化，请修改。", MsgBoxStyle.Information, "提示")
                    Return False
                End If
                limValue = limName


                limbnumId = CInt(value)
            End If


        Else
            ' Counts must lie in 1 to 10 before a fitting layout id is searched for.
            If CInt(value) <= 0 OrElse CInt(value) > 10 Then
                MsgBox("请输入正确的肢数！", MsgBoxStyle.Information, "提示")
                Return False

            End If
            Dim limbnumid1 As Integer = 0
            ' BeamIsUpdateGjzs returns the first layout id for "φ"+count that fits the bars. The
            ' count text itself stays the display value.
            If Not BeamIsUpdateGjzs(Me, value, limbnumid1) Then
                MsgBox("下部钢筋不符合规范,导致肢数发生变化，请修改。", MsgBoxStyle.Information, "提示")
                Return False
            End If

            limValue = value


            limbnumId = limbnumid1
            GetLimBnumId1(Me, limValue, limbnumid1)
        End If


        Return True

    End Function

    Public Property Limbnum As String
        Get
            Return _limbnum
        End Get
        Set(ByVal value As String)
            ' An empty value only clears the limbnum column; the cached _limbnum and _limbid are
            ' left as they were.
            If value = "" Then
                Dim sql As String = " update gj_ins_slab set limbnum = '" & value & "' where id=" & _id & ""

                g_db.SqlParameters.Clear()
                g_db.ExecSQLPara(sql, True)
            Else

                ' In edit mode the value is taken as an id. It is written unchecked on
                ' non-reference spans, and its name is looked up for display.
                If _isEdit = 1 Then
                    If _ks <> "基准" Then


                        Dim sql As String = " update gj_ins_slab set limbnum = '" & SqlText(value) & "' where id=" & _id & ""
                        g_db.SqlParameters.Clear()
                        g_db.ExecSQLPara(sql, True)

                    End If

                    Dim gjzs As String = LimbBaseClass.Load_gj_ins_beam_gjzs_base_name_byId(value)
                    _limbnum = gjzs
                    _limbid = value

                Else


                    '设置肢数
                    Dim limbNumid As Integer = 0
                    Dim limValue As String = ""
                    ' Outside edit mode, SetLimbnumValue must accept the value before anything is
                    ' stored.
                    If Not SetLimbnumValue(value, limbNumid, limValue) Then
                        Return
                    End If

                    ' The reference span keeps its leg id in the 上部加强筋 property item.
                    If _ks = "基准" Then

                        UpDateIns_cpt_item_rebar_propertyValue(_pubid, "上部加强筋", limbNumid)
                        _limbnum = limValue
                        _limbid = limbNumid
                    Else

                        _limbnum = limValue
                        _limbid = limbNumid

                        ' An id equal to the reference item is dropped when both bar fields are
                        ' empty, so the span inherits it and the row's limbnum column below
                        ' receives "".
                        If Centersteel = "" AndAlso Bottomsteel = "" AndAlso LimbId.Length > 0 AndAlso JzColValue("上部加强筋").Equals(LimbId) Then
                            LimbId = ""
                        End If
                        '生成本跨肢数自定义参数 主筋岔开
                        Dim str = " update gj_ins_slab set limbnum = '" & _limbid & "' where id=" & _id & ""

                        g_db.SqlParameters.Clear()
                        g_db.ExecSQLPara(str, True)
                    End If

                End If
            End If
        End Set
    End Property

    Public Property LeftLimbId As String
        Get
            Return _leftlimbid
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            value = value.TrimEnd

            _leftlimbid = value
        End Set

    End Property
    Public Property LeftLimbnum As String
        Get
            Return _leftlimbnum
        End Get
        Set(ByVal value As String)

            ' Empty input clears only the leftlimbnum column and leaves the cached fields
            ' unchanged.
            If value = "" Then
                Dim sql As String = " update gj_ins_slab set leftlimbnum = '" & value & "' where id=" & _id & ""
                g_db.SqlParameters.Clear()
                g_db.ExecSQLPara(sql, True)

            Else


                Dim limbnumId As Integer = 0
                Dim limValue As String = ""
                '设置肢数
                If SetLimbnumValue(value, limbnumId, limValue) Then
                    _leftlimbnum = limValue
                    _leftlimbid = limbnumId
                    ' A left id equal to the main id is stored as empty, so the row records only a
                    ' real override.
                    If limbnumId.ToString.Equals(_limbid) Then
                        _leftlimbid = ""
                    End If
                    '生成本跨肢数自定义参数 主筋岔开
                    Dim str = " update gj_ins_slab set leftlimbnum = '" & _leftlimbid & "' where id=" & _id & ""

                    g_db.SqlParameters.Clear()
                    g_db.ExecSQLPara(str, True)
                End If
            End If
        End Set
    End Property
    Public Property RightLimbId As String
        Get
            Return _rightlimbid
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            value = value.TrimEnd

            _rightlimbid = value
        End Set

    End Property
    Public Property RightLimbnum As String
        Get
            Return _rightlimbnum
        End Get
        Set(ByVal value As String)
            ' Empty input clears only the rightlimbnum column, as for the left side.
            If value = "" Then
                Dim sql As String = " update gj_ins_slab set rightlimbnum = '" & value & "' where id=" & _id & ""
                g_db.SqlParameters.Clear()
                g_db.ExecSQLPara(sql, True)

            Else
                Dim limbnumId As Integer = 0
                Dim limValue As String = ""
                '设置肢数
                If SetLimbnumValue(value, limbnumId, limValue) Then

                    _rightlimbnum = limValue
                    _rightlimbid = limbnumId
                    ' A right id equal to the main id is stored as empty, as for the left side.
                    If limbnumId.ToString.Equals(_limbid) Then
                        _rightlimbid = ""
                    End If
                    '生成本跨肢数自定义参数 主筋岔开
                    Dim str = " update gj_ins_slab set rightlimbnum = '" & _rightlimbid & "' where id=" & _id & ""

                    g_db.SqlParameters.Clear()
                    g_db.ExecSQLPara(str, True)

                End If
            End If
        End Set
    End Property


    Sub GetLimBnumId1(data As NewPFBGCalss, zsname As String, ByRef limbnumId As Integer)
        ' Resolves the upper and lower bar text with the same fallbacks as GetGirderGjzs, with no
        ' caller-supplied value. GetLimbNumId then chooses an id from the values parsed out of
        ' each.
        Dim sbColVale As String = "上部加强筋"
        Dim xbColVale As String = "下部加强筋"
        Dim sbValue As String = ""
        sbValue = data.Centersteel
        If data._typeName = "梁" Then
            sbValue = data.Bottomsteel
        End If
        If sbValue = "" Then
            If data.Ks = "基准" Then
                sbValue = data._jzUp
                If data._typeName = "梁" Then
                    sbValue = data.JzDown
                End If
            ElseIf Not data._jzColValue Is Nothing AndAlso data._jzColValue.Contains(sbColVale) Then
                sbValue = data._jzColValue(sbColVale).ToString
            End If
        End If

        Dim xbValue As String = ""
        xbValue = data.Bottomsteel
        If data._typeName = "梁" Then
            xbValue = data.Centersteel
        End If
        If xbValue = "" Then
            If data.Ks = "基准" Then
                xbValue = data._jzDown
                If data._typeName = "梁" Then
                    xbValue = data.JzUp
                End If
            ElseIf Not data._jzColValue Is Nothing AndAlso data._jzColValue.Contains(xbColVale) Then
                xbValue = data._jzColValue(xbColVale).ToString
            End If
        End If

        Dim limbNum1 As Integer = 0
        Dim limbNum2 As Integer = 0

        ' Each side is parsed only when non-empty, so an empty side leaves its value at 0.
        If sbValue.Length > 0 Then
            GirderUpperAndLowerInfoAnaly(sbValue, limbNum1, Nothing, True)
        End If
        If xbValue.Length > 0 Then
            GirderUpperAndLowerInfoAnaly(xbValue, limbNum2, Nothing, False)
        End If

        '取得肢数  肢数的设置会更新主筋，如果主筋 单个配筋的话。
        limbnumId = GetLimbNumId(limbNum1, limbNum2, zsname)

        ' When GetLimbNumId finds nothing, each listed name has a threshold n from 2 to 6. A fixed
        ' id is chosen when the upper value is at least n or the lower value is below n.
        If limbnumId = 0 Then
            Select Case zsname
                Case "余重超限配筋"
                    If limbNum1 >= 2 OrElse limbNum2 < 2 Then
                        limbnumId = 16
                    End If
                ' With n = 3, upper 2 and lower 4 keep the id at 0, while upper 3 and lower 4 give
                ' 15002.
                Case "余重超限配筋-1  φ18厚板"
                    If limbNum1 >= 3 OrElse limbNum2 < 3 Then
                        limbnumId = 15002
                    End If

                Case "余重超限配筋-2  φ22厚板"
                    If limbNum1 >= 4 OrElse limbNum2 < 4 Then
                        limbnumId = 15001
                    End If

                Case "余重超限配筋-1  φ25厚板"
                    If limbNum1 >= 5 OrElse limbNum2 < 5 Then
                        limbnumId = 15003
                    End If

                Case "余重超限配筋-2  φ28厚板"
                    If limbNum1 >= 6 OrElse limbNum2 < 6 Then
                        limbnumId = 22
                    End If

            End Select
        End If
    End Sub

    Public Property Leftencryptlentgh As String
        Get
            Return _leftencryptlentgh
        End Get
        Set(ByVal value As String)
            Call FormatString(value)
            ' The unchanged test ignores case, so only a real change triggers validation and a
            ' write.
            If value.ToLower = _leftencryptlentgh.ToLower Then
                Exit Property
            End If
            ' Validation sees the raw text; FormatEncryptedLength normalizes it only after it
            ' passes.
            If ckGriderSteel(value, NameOf(Leftencryptlentgh)) Then
                value = FormatEncryptedLength(value)
                _leftencryptlentgh = value

                UpdateFkData(Me)
            End If
        End Set
    End Property

    Public Property Rightencryptlength As String
        Get
            Return _rightencryptlength
        End Get
        Set(ByVal value As String)
            Call FormatString(value)
            If value.ToLower = _rightencryptlength.ToLower Then
                Exit Property
            End If
            ' Same flow as the left length, storing into _rightencryptlength.
            If ckGriderSteel(value, NameOf(Leftencryptlentgh)) Then
                value = FormatEncryptedLength(value)
                _rightencryptlength = value
                UpdateFkData(Me)
            End If
        End Set
    End Property

    Public Property Leftencryptpj As String
        Get
            Return _leftencryptpj
        End Get
        Set(ByVal value As String)
            ' Unlike FormatString, this path maps only the full-width plus and upper-cases, so Φ
            ' is not converted to C.
            If value Is Nothing Then value = ""
            value = value.TrimEnd

            ' value cannot be Nothing here because of the line above; the test only skips the
            ' Replace on empty text.
            If value IsNot Nothing AndAlso value <> "" Then
                value = Replace(value, "＋", "+")
            End If
            value = value.ToUpper

            If value.ToUpper()= _leftencryptpj.ToUpper() Then
                Exit Property
            End If

            If ckGriderSteel(value, NameOf(Leftencryptpj)) Then
                _leftencryptpj = value
                UpdateFkData(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps full-width brackets to ASCII, and circled digits and Chinese numerals to digits. For
    ''' example, "（三）" becomes "(3)".
    ''' </summary>
    Private Function FormatEncryptedLength(ByVal value As String) As String


        value = value.Replace("（", "(").Replace("）", ")")

        value = value.Replace("【", "[").Replace("】", "]")
        value = value.Replace("｛", "{").Replace("｝", "}")
        value = value.Replace("①", "1").Replace("②", "2").Replace("③", "3").Replace("④", "4").Replace("⑤", "5").Replace("⑥", "6").Replace("⑦", "7").Replace("⑧", "8").Replace("⑨", "9").Replace("⑩", "0")
        value = value.Replace("零", "0").Replace("一", "1").Replace("二", "2").Replace("三", "3").Replace("四", "4").Replace("五", "5").Replace("六", "6").Replace("七", "7").Replace("八", "8").Replace("九", "9")
        Return value
    End Function

    Public Property Rightencryptpj As String
        Get
            Return _rightencryptpj
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            value = value.TrimEnd

            ' Same normalization as Leftencryptpj, with the same rule used for validation.
            If value IsNot Nothing AndAlso value <> "" Then
                value = Replace(value, "＋", "+")
            End If
            value = value.ToUpper

            If value.ToUpper()= _rightencryptpj.ToUpper() Then
                Exit Property
            End If
            If ckGriderSteel(value, NameOf(Leftencryptpj)) Then
                _rightencryptpj = value
                UpdateFkData(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter always refuses with a message, so this value changes only through the first
    ''' constructor.
    ''' </summary>
    Public Property Secondwidth As String
        Get
            Return _secondwidth
        End Get
        Set(ByVal value As String)


            MsgBox("不可操作！", MsgBoxStyle.OkOnly, "提示")

        End Set
    End Property

    ''' <summary>
    ''' Empty text passes. Otherwise the Verify pattern decides, and its message is shown on
    ''' rejection.
    ''' </summary>
    Public Function ckSecondWidth(newvalue As String) As Boolean


        Dim retinfo As String = Nothing

        If Verify(Data_Old.Regexdefine.TXB, newvalue, retinfo) OrElse newvalue = "" Then
            Return True
        Else
            MsgBox(retinfo, MsgBoxStyle.OkOnly, "提示")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Read-only in practice: assignment only shows the refusal message.
    ''' </summary>
    Public Property Additionhoop As String
        Get
            Return _additionhoop
        End Get
        Set(ByVal value As String)


            MsgBox("不可操作！", MsgBoxStyle.OkOnly, "提示")

        End Set
    End Property

    ''' <summary>
    ''' Read-only in practice, like Additionhoop.
    ''' </summary>
    Public Property Hangsteel As String
        Get
            Return _hangsteel
        End Get
        Set(ByVal value As String)

            MsgBox("不可操作！", MsgBoxStyle.OkOnly, "提示")

        End Set
    End Property

    ''' <summary>
    ''' Empty text passes; otherwise the FJJ pattern decides.
    ''' </summary>
    Public Function ckHangsteel(newvalue As String) As Boolean

        Dim retinfo As String = Nothing

        If Verify(Data_Old.Regexdefine.FJJ, newvalue, retinfo) OrElse newvalue = "" Then
            Return True
        Else
            MsgBox(retinfo, MsgBoxStyle.OkOnly, "提示")
            Return False
        End If
    End Function

    Public Property Ysteellen As String
        Get
            Return _ysteellen
        End Get
        Set(ByVal value As String)
            ' Only trims and upper-cases, with no Φ mapping, then validates through ckYsteelLen
            ' before rewriting the row.
            If value Is Nothing Then value = ""
            value = value.TrimEnd

            value = value.ToUpper
            If value.ToUpper()= _ysteellen.ToUpper() Then
                Exit Property
            End If

            If ckYsteelLen(value) Then
                _ysteellen = value

                UpdateFkData(Me)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Uses the same ZSJJ pattern as ckYsteelHight; empty text passes.
    ''' </summary>
    Public Function ckYsteelLen(newvalue As String) As Boolean
        Dim retinfo As String = Nothing

        If Verify(Data_Old.Regexdefine.ZSJJ, newvalue, retinfo) OrElse newvalue = "" Then
            Return True
        Else
            MsgBox(retinfo, MsgBoxStyle.OkOnly, "提示")
            Return False
        End If
    End Function

    Public Property Ysteelhight As String
        Get
            Return _ysteelhight
        End Get
        Set(ByVal value As String)
            ' Same normalization and write path as Ysteellen.
            If value Is Nothing Then value = ""
            value = value.TrimEnd


            value = value.ToUpper
            If value.ToUpper()= _ysteelhight.ToUpper() Then
                Exit Property
            End If

            If ckYsteelHight(value) Then
                _ysteelhight = value

                UpdateFkData(Me)
            End If

        End Set
    End Property

    Public Function ckYsteelHight(newvalue As String) As Boolean
        Dim retinfo As String = Nothing

        If Verify(Data_Old.Regexdefine.ZSJJ, newvalue, retinfo) OrElse newvalue = "" Then
            Return True
        Else
            MsgBox(retinfo, MsgBoxStyle.OkOnly, "提示")
            Return False
        End If
    End Function

    Public Property Addsteel As String
        Get
            Return _addsteel
        End Get
        Set(ByVal value As String)
            ' Trimmed and upper-cased only, then checked against the FJJSJS pattern.
            If value Is Nothing Then value = ""
            value = value.TrimEnd

            value = value.ToUpper
            If value.ToUpper()= _addsteel.ToUpper() Then
                Exit Property
            End If
            If ckAddSteel(value) Then
                _addsteel = value

                UpdateFkData(Me)
            End If

        End Set
    End Property

    Public Function ckAddSteel(newvalue As String) As Boolean

        Dim retinfo As String = Nothing

        If Verify(Data_Old.Regexdefine.FJJSJS, newvalue, retinfo) OrElse newvalue = "" Then
            Return True
        Else
            MsgBox(retinfo, MsgBoxStyle.OkOnly, "提示")
            Return False
        End If
    End Function

    Public Property Addhoop As String
        Get
            Return _addhoop
        End Get
        Set(ByVal value As String)
            ' Trimmed and upper-cased only, then checked against the HPJ pattern.
            If value Is Nothing Then value = ""
            value = value.TrimEnd

            value = value.ToUpper
            If value.ToUpper()= _addhoop.ToUpper() Then
                Exit Property
            End If
            If ckAddHoop(value) Then
                _addhoop = value

                UpdateFkData(Me)
            End If

        End Set
    End Property

    Public Function ckAddHoop(newvalue As String) As Boolean
        Dim retinfo As String = Nothing

        If Verify(Data_Old.Regexdefine.HPJ, newvalue, retinfo) OrElse newvalue = "" Then
            Return True
        Else
            MsgBox(retinfo, MsgBoxStyle.OkOnly, "提示")
            Return False
        End If
    End Function


    Public Property JzUp As String
        Get
            Return _jzUp
        End Get
        Set(ByVal value As String)
            Call FormatString(value)
            If value = _jzUp Then
                Exit Property
            End If

            ' Assignments on non-reference spans are silently ignored; only the reference span
            ' stores upper reference text.
            If _ks = "基准" Then
                If _isEdit = 1 Then
                    _jzUp = value
                Else
                    Call UpdateJzUp(value)

                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Validates under the Centersteel rule, then re-checks the leg id with isJz True, so only
    ''' reference text feeds the check.
    ''' </summary>
    Private Sub UpdateJzUp(value As String)
        If ckGriderSteel(value, NameOf(Centersteel)) Then

            Dim limbNum1 As Integer = 0
            Dim isUpdateGjzs As Boolean = False
            If _typeName = "梁" Then
                isUpdateGjzs = GetGirderGjzs(Me, True, LimbId, "", value, limbNum1, 2)
            Else
                isUpdateGjzs = GetGirderGjzs(Me, True, LimbId, value, "", limbNum1, 1)
            End If
            ' On failure _limbid becomes 16 and is written to the 上部加强筋 item. The warning is
            ' skipped when the old id was "4480" or empty.
            If Not isUpdateGjzs Then
                If _limbid <> "4480" AndAlso _limbid <> "" Then
                    MsgBox("下部钢筋不符合规范,导致肢数发生变化，请修改。", MsgBoxStyle.Information, "提示")
                End If
                _limbid = limbNum1
                UpDateIns_cpt_item_rebar_propertyValue(_pubid, "上部加强筋", limbNum1)
            End If

            _jzUp = value

            ' For 梁 this text lives in the 下部加强筋 item, matching how the second constructor loads
            ' _jzUp.
            If _typeName = "梁" Then
                UpDateIns_cpt_item_rebar_propertyValue(_pubid, "下部加强筋", value)
            Else
                UpDateIns_cpt_item_rebar_propertyValue(_pubid, "上部加强筋", value)

            End If

        End If
    End Sub

    Public Property JzDown As String
        Get
            Return _jzDown
        End Get
        Set(ByVal value As String)
            Call FormatString(value)
            If value = _jzDown Then
                Exit Property
            End If

            ' Like JzUp, this only takes effect on the reference span.
            If _ks = "基准" Then
                If _isEdit = 1 Then
                    _jzDown = value
                Else
                    Call UpdateJzDown(value)

                End If

            End If

        End Set
    End Property

    ''' <summary>
    ''' Mirror of UpdateJzUp: for 梁 the lower reference text is the upper bar, so it is checked with
    ''' caseIndex 1.
    ''' </summary>
    Private Sub UpdateJzDown(value As String)
        If ckGriderSteel(value, NameOf(Bottomsteel)) Then
            Dim limbNum1 As Integer = 0
            Dim isUpdateGjzs As Boolean = False
            If TypeName = "梁" Then
                isUpdateGjzs = GetGirderGjzs(Me, True, LimbId, value, "", limbNum1, 1)
            Else
                isUpdateGjzs = GetGirderGjzs(Me, True, LimbId, "", value, limbNum1, 2)
            End If
            If Not isUpdateGjzs Then
                If _limbid <> "4480" AndAlso _limbid <> "" Then
                    MsgBox("下部钢筋不符合规范,导致肢数发生变化，请修改。", MsgBoxStyle.Information, "提示")
                End If

                _limbid = limbNum1
                UpDateIns_cpt_item_rebar_propertyValue(_pubid, "上部加强筋", limbNum1)
            End If

            _jzDown = value
            ' For 梁 this text lives in the 上部加强筋 item, the counterpart of the swap in UpdateJzUp.
            If TypeName = "梁" Then
                UpDateIns_cpt_item_rebar_propertyValue(_pubid, "上部加强筋", value)
            Else
                UpDateIns_cpt_item_rebar_propertyValue(_pubid, "下部加强筋", value)
            End If
        End If
    End Sub

    Public Property JzSide As String
        Get
            Return _jzSide
        End Get
        Set(ByVal value As String)
            Call FormatString(value)
            value = value.Replace("；", ";")
            If value = _jzSide Then
                Exit Property
            End If
            ' Side reference text is stored only on the reference span.
            If _ks = "基准" Then
                If _isEdit = 1 Then
                    _jzSide = value
                Else
                    Call UpdateJzSide(value)
                End If

            End If

        End Set
    End Property

    Private Sub UpdateJzSide(value As String)
        ' Reshaped before validation and checked under the Sidesteel rule.
        value = ExpressValueUtility.FormatSideSteelValue(value)
        If ckGriderSteel(value, NameOf(Sidesteel)) Then
            _jzSide = value
            UpDateIns_cpt_item_rebar_propertyValue(_pubid, "加强筋侧面筋", value)
            ' Tie text is refreshed when it is empty or generated, and always when the side text
            ' is cleared.
            If value <> "" AndAlso (_tiepiece = "" OrElse _tiepiece.Contains("＋") And _tiepiece.Contains(";")) Then
                _tiepiece = GetDefaultTiepiece(_eleIns, _hooppj, value, doc)
            ElseIf value = "" Then
                _tiepiece = GetDefaultTiepiece(_eleIns, _hooppj, value, doc)
            End If

            ' Empty or generated tie text is stored as "" in 侧面筋; otherwise the tie text itself is
            ' stored.
            If _tiepiece = "" OrElse _tiepiece.Contains("＋") And _tiepiece.Contains(";") Then
                UpDateIns_cpt_item_rebar_propertyValue(_pubid, "侧面筋", "")
            Else
                UpDateIns_cpt_item_rebar_propertyValue(_pubid, "侧面筋", _tiepiece)
            End If

        End If
    End Sub

    Public ReadOnly Property Id As String
        Get
            Return _id
        End Get

    End Property

    ''' <summary>
    ''' Trimmed only. It is written to the fid column on the next UpdateFkData.
    ''' </summary>
    Public Property Fid As String
        Get
            Return _fid
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            value = value.TrimEnd

            _fid = value
        End Set
    End Property


    ''' <summary>
    ''' Not persisted here; the next UpdateFkData writes it to LeftEleid.
    ''' </summary>
    Public Property LeftEleid As Integer
        Get
            Return _leftEleid
        End Get
        Set(value As Integer)
            _leftEleid = value
        End Set
    End Property

    ''' <summary>
    ''' Not persisted here; the next UpdateFkData writes it to RightEleid.
    ''' </summary>
    Public Property RightEleid As Integer
        Get
            Return _rightEleid
        End Get
        Set(value As Integer)
            _rightEleid = value
        End Set
    End Property

    ''' <summary>
    ''' Instance class name; the value "梁" swaps the upper and lower roles throughout the leg
    ''' checks.
    ''' </summary>
    Private ReadOnly Property TypeName As String
        Get
            Return _typeName
        End Get

    End Property
    Public Property Objebt As Integer
        Get
            Return _objebt
        End Get
        Set(value As Integer)
            _objebt = value
        End Set
    End Property

    Public ReadOnly Property Pubid As Integer
        Get
            Return _pubid
        End Get

    End Property

    Public ReadOnly Property EleIns As Element
        Get
            Return _eleIns
        End Get

    End Property

    Public ReadOnly Property JzValue As String
        Get
            Return _jzSideValue
        End Get

    End Property

    ''' <summary>
    ''' Written to the rightType column by UpdateFkData.
    ''' </summary>
    Public Property SideUpdate As Integer
        Get
            Return _sideUpdate
        End Get
        Set(value As Integer)
            _sideUpdate = value
        End Set
    End Property

    ''' <summary>
    ''' Setting 1 switches setters to direct storage and makes GetFk return the original model.
    ''' </summary>
    Public Property IsEdit As Integer
        Get
            Return _isEdit
        End Get
        Set(value As Integer)
            _isEdit = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from property grids through Browsable(False).
    ''' </summary>
    <Browsable(False)>
    Public Property JzColValue() As Collection
        Get
            Return _jzColValue
        End Get
        Set(value As Collection)
            _jzColValue = value
        End Set

    End Property

    ''' <summary>
    ''' 创建正筋输入数据
    ''' </summary>
    ''' <param name="pBeamIns">构件实例</param>
    ''' <param name="gf">钢筋面板数据</param>
    ''' <param name="_kh">跨号</param>
    Public Sub New(ByVal pBeamIns As DB.CInstance, gf As GirderFKModel, gInfo As NewGriderInfo,
                   ByVal _kh As Integer, ByVal insEle As Element, ByRef ksIndex As Integer)

        ' The element's property items; they are also kept in _jzColValue for later fallbacks.
        Dim JzColValue As Collection = pBeamIns.ProItemArray.ToCollection
        CElem = pBeamIns
        FKModel = gf
        doc = pBeamIns.doc
        ' The zero-based index becomes one-based text: 0 gives "1".
        Kh = (_kh + 1).ToString

        _typeName = pBeamIns.ClassName
        Dim libeature As String = GetPropertyValue(insEle, "钢筋所属", doc)

        Me.gInfo = gInfo

        ' A span missing either neighbour becomes the reference span and increments ksIndex. Later
        ' spans get Girdernum minus the references counted so far: Girdernum 5 with ksIndex 1
        ' gives "4".
        If gInfo.leftObj Is Nothing Or gInfo.rightObj Is Nothing Then
            _ks = "基准"
            ksIndex += 1
        Else
            _ks = (gf.Girdernum - ksIndex).ToString

        End If

        _eleName = gInfo.Obj.element.Name

        _id = gf.ID.ToString

        _centersteel = gf.Centersteel

        ' Left bars are kept when a right neighbour exists and 钢筋所属 is "梁端", even without a left
        ' neighbour. Otherwise they are dropped when there is no left neighbour.
        If gInfo.rightObj IsNot Nothing AndAlso libeature = "梁端" Then
            _leftsteel = gf.Leftsteel

        ElseIf gInfo.leftObj Is Nothing Then
            _leftsteel = ""
        Else

            _leftsteel = gf.Leftsteel
        End If


        ' Mirror rule: right bars survive a missing right neighbour only for "梁端" with a left
        ' neighbour present.
        If gInfo.leftObj IsNot Nothing AndAlso libeature = "梁端" Then
            _rightsteel = gf.Rightsteel

        ElseIf gInfo.rightObj Is Nothing Then
            _rightsteel = ""
        Else
            _rightsteel = gf.Rightsteel
        End If

        _bottomsteel = gf.Bottomsteel
        _jzColValue = JzColValue
        _sidesteel = gf.Sidesteel

        _tiepiece = ""

        _sideUpdate = gf.RightType
        If JzColValue.Contains("加强筋侧面筋") Then
            _jzSideValue = JzColValue("加强筋侧面筋")
        End If
        ' An empty row spacing outside edit mode falls back to the 箍筋 item. In edit mode the row
        ' value is used even when empty.
        If gf.Hooppj = "" AndAlso gf.isEdit = 0 Then
            If JzColValue.Contains("箍筋") Then
                _hooppj = JzColValue("箍筋").ToString
            End If
        Else
            _hooppj = gf.Hooppj
        End If
        '获取侧面筋拉筋
        If gf.isEdit = 0 Then
            Dim sideValue As String = _sidesteel

            If sideValue = "" Then
                sideValue = _jzSideValue
            End If
            If Not String.IsNullOrWhiteSpace(sideValue) Then

                Dim tiepiece = gf.Tiepiece
                ' Here either "＋" or ";" alone marks tie text as replaceable, unlike the setters,
                ' which need both. The row value is tried first, then the 侧面筋 item, then a
                ' generated default.
                If String.IsNullOrWhiteSpace(tiepiece) OrElse tiepiece.Contains("＋") OrElse tiepiece.Contains(";") Then

                    Dim oldTiepick As String = ""
                    If JzColValue.Contains("侧面筋") Then
                        oldTiepick = JzColValue("侧面筋").ToString
                    End If

                    If String.IsNullOrWhiteSpace(oldTiepick) OrElse oldTiepick.Contains("＋") OrElse oldTiepick.Contains(";") Then
                        _tiepiece = GetDefaultTiepiece(_eleIns, _hooppj, sideValue, doc)
                    Else
                        _tiepiece = oldTiepick
                    End If


                Else
                    _tiepiece = gf.Tiepiece
                End If
            End If
        Else
            _tiepiece = gf.Tiepiece
        End If

        If gf.isEdit = 0 Then
            ' GetLimbNum1 reads _centersteel and _bottomsteel, so those must be assigned before
            ' this call, as they are above.
            GetLimbNum1(gf.LimbNum, JzColValue, _limbnum, _limbid)
        Else
            _limbnum = LimbBaseClass.Load_gj_ins_beam_gjzs_base_name_byId(gf.LimbNum)
            _limbid = gf.LimbNum

        End If

        ' A zero value shows the main leg text on the left and leaves _leftlimbid empty.
        If gf.A3 = 0 Then
            _leftlimbnum = _limbnum
        Else
            GetLimbNum1(gf.A3, JzColValue, _leftlimbnum, _leftlimbid)
        End If
        ' Same rule for the right side.
        If gf.A4 = 0 Then
            _rightlimbnum = _limbnum
        Else
            GetLimbNum1(gf.A4, JzColValue, _rightlimbnum, _rightlimbid)
        End If

        ' Stored lengths pass through GetEncryptLentgh with the instance before display.
        _leftencryptlentgh = GirderFKModelClass.GetEncryptLentgh(CElem, gf.Leftencryptlentgh)
        _rightencryptlength = GirderFKModelClass.GetEncryptLentgh(CElem, gf.Rightencryptlentgh)

        _leftencryptpj = gf.Leftencryptpj
        _rightencryptpj = gf.Rightencryptpj
        _secondwidth = gf.Secondwidth
        _additionhoop = gf.Additionhoop
        _hangsteel = gf.Hangsteel

        _eleIns = insEle
        _ysteellen = gf.Ysteellen.ToString
        _ysteelhight = gf.Ysteelhight.ToString
        _addsteel = gf.Addsteel
        _addhoop = gf.Addhoop

        _fid = gf.PID.ToString()
        _leftEleid = gf.LeftEleId
        _rightEleid = gf.RightEleId

        _objebt = CInt(gf.objebt)
        _pubid = pBeamIns.Pubid
        ' Assigned last; nothing above reads the field, since the constructor tests gf.isEdit
        ' directly.
        _isEdit = gf.isEdit
    End Sub
    ''' <summary>
    ''' Leaves every field at its declared default; SetYwData or SetJzData can then fill the text
    ''' fields.
    ''' </summary>
    Public Sub New()

    End Sub


    ''' <summary>
    ''' Assigns raw text without normalization, validation, leg checks or database writes.
    ''' </summary>
    Public Sub SetYwData(ksValue As String, leftstr As String, rightstr As String, midstr As String, downStr As String, gjStr As String, yjStr As String, gjzs As String)
        _leftsteel = leftstr
        _rightsteel = rightstr
        _centersteel = midstr
        _bottomsteel = downStr
        _hooppj = gjStr
        _sidesteel = yjStr
        _limbnum = gjzs
        _ks = ksValue

    End Sub
    ''' <summary>
    ''' Raw assignment of the reference fields, with the same lack of checks or writes as SetYwData.
    ''' </summary>
    Public Sub SetJzData(ksValue As String, midstr As String, downStr As String, gjStr As String, yjStr As String, gjzs As String)

        _ks = ksValue
        _jzUp = midstr
        _jzDown = downStr
        _hooppj = gjStr
        _jzSide = yjStr
        _limbnum = gjzs

    End Sub

    '判断肢数
    Public Sub GetLimbNum1(limbNumValue As String, colValues As Collection, ByRef rflimbnum As String, ByRef rflimbid As String)

        ' With no own leg setting and both bar fields empty, the leg text comes from the reference
        ' 上部加强筋 item. Any of the five listed names is shown as-is, and other values are looked up
        ' as ids. The id output is then cleared, so no override is recorded.
        If (limbNumValue = "" OrElse limbNumValue = "通长") AndAlso _centersteel = "" AndAlso _bottomsteel = "" Then
            If colValues.Contains("上部加强筋") Then
                rflimbid = colValues("上部加强筋")
                If Not (rflimbid <> "余重超限配筋" AndAlso
                    rflimbid <> "余重超限配筋-1  φ18厚板" AndAlso
                    rflimbid <> "余重超限配筋-2  φ22厚板" AndAlso
                    rflimbid <> "余重超限配筋-1  φ25厚板") OrElse
                    rflimbid = "余重超限配筋-2  φ28厚板" Then
                    rflimbnum = rflimbid
                ElseIf rflimbid IsNot Nothing AndAlso rflimbid <> "" Then
                    rflimbnum = SqlRebarData.GetzsNamebyhexzsid(CInt(rflimbid)).ToUpper
                End If
                rflimbid = ""
            End If
        Else

            If limbNumValue IsNot Nothing AndAlso limbNumValue <> "" AndAlso limbNumValue <> "通长" Then

                ' Numeric settings above 10 are ids whose name is looked up; 1 to 10 are counts
                ' used as both id and text.
                If CInt(limbNumValue) > 10 Then
                    rflimbid = limbNumValue
                    rflimbnum = SqlRebarData.GetzsNamebyhexzsid(CInt(rflimbid))
                Else
                    rflimbid = limbNumValue
                    rflimbnum = limbNumValue
                End If
            ElseIf limbNumValue Is Nothing OrElse limbNumValue = "" Then

                rflimbid = colValues("上部加强筋")
                If Not (rflimbid <> "余重超限配筋" AndAlso
                    rflimbid <> "余重超限配筋-1  φ18厚板" AndAlso
                    rflimbid <> "余重超限配筋-2  φ22厚板" AndAlso
                    rflimbid <> "余重超限配筋-1  φ25厚板") OrElse
                    rflimbid = "余重超限配筋-2  φ28厚板" Then
                    rflimbnum = rflimbid
                ElseIf rflimbid IsNot Nothing AndAlso rflimbid <> "" Then
                    rflimbnum = SqlRebarData.GetzsNamebyhexzsid(CInt(rflimbid)).ToUpper
                End If
                rflimbid = ""
            Else
                rflimbnum = limbNumValue
                rflimbid = limbNumValue
            End If
        End If
        ' Guarantees a non-Nothing display string for the callers' later comparisons.
        If rflimbnum Is Nothing Then
            rflimbnum = ""
        End If

    End Sub

    Public Sub New(ByVal pBeamIns As DB.CInstance, insEle As Element)


        ' Builds the reference span ("基准") directly from the element's property items, with no
        ' gj_ins_slab row behind it.
        CElem = pBeamIns

        doc = pBeamIns.doc

        Dim colValues As Collection = pBeamIns.ProItemArray.ToCollection
        _pubid = pBeamIns.Pubid
        _typeName = pBeamIns.ClassName
        _ks = "基准"
        _eleName = insEle.Name
        ' For 梁 the upper reference text comes from 下部加强筋 and the lower from 上部加强筋, the same swap
        ' UpdateJzUp and UpdateJzDown write back.
        If TypeName = "梁" Then
            If colValues.Contains("下部加强筋") Then
                _jzUp = colValues("下部加强筋").ToString
            End If
        Else
            If colValues.Contains("上部加强筋") Then
                _jzUp = colValues("上部加强筋").ToString
            End If

        End If

        If TypeName = "梁" Then
            If colValues.Contains("上部加强筋") Then
                _jzDown = colValues("上部加强筋").ToString
            End If

        Else
            If colValues.Contains("下部加强筋") Then
                _jzDown = colValues("下部加强筋").ToString
            End If

        End If

        If colValues.Contains("箍筋") Then
            _hooppj = colValues("箍筋").ToString
        End If
        If colValues.Contains("加强筋侧面筋") Then
            _jzSide = colValues("加强筋侧面筋").ToString
        End If

        ' The side reference doubles as the fallback side text used by Hooppj.
        _jzSideValue = _jzSide

        If colValues.Contains("侧面筋") Then

            _tiepiece = colValues("侧面筋").ToString
        End If
        ' A default tie is generated only when side text exists and no tie text was stored.
        If Not String.IsNullOrWhiteSpace(_jzSide) AndAlso String.IsNullOrWhiteSpace(_tiepiece) Then
            _tiepiece = GetDefaultTiepiece(pBeamIns.Elem, _hooppj, _jzSide, doc)
        End If
        Dim isEditText As String = ""
        If colValues.Contains("是否修改").ToString Then
            isEditText = colValues("是否修改").ToString
        End If
        ' In edit mode the leg id is fetched by Pubid, and its name is loaded for display.
        If isEditText = "是" Then
            _isEdit = 1
            _limbid = LimbBaseClass.GetBeamIdByPubid(Pubid)
            _limbnum = LimbBaseClass.Load_gj_ins_beam_gjzs_base_name_byId(_limbid)
        Else
            If colValues.Contains("上部加强筋") Then
                Dim zsName As String = Nothing

                ' A numeric item outside defaultGjzsList is an id whose name is looked up.
                ' Anything else, including "4501", is kept as the display text with _limbid left
                ' empty.
                If IsNumeric(colValues("上部加强筋")) AndAlso Not defaultGjzsList.Contains(colValues("上部加强筋").ToString) Then

                    _limbid = colValues("上部加强筋")

                    zsName = GetzsNamebygjid(colValues("上部加强筋"))
                Else
                    zsName = colValues("上部加强筋").ToString

                End If
                _limbnum = zsName

            End If

        End If

        _eleIns = insEle

        _jzColValue = colValues
    End Sub

    ''' <summary>
    ''' Doubles single quotes so text fits inside the quoted SQL literals: "O'B" becomes "O''B".
    ''' Nothing becomes "".
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Rewrites every column of the row GFK.Id from the current property values. The limbnum column
    ''' gets the leg id, not its display text.
    ''' </summary>
    Public Sub UpdateFkData(GFK As NewPFBGCalss)
        Dim ishoophpj As String = ""

        '如果ishoophpj不为空，则跟新数据

        If GFK.IsUpdataHooppj Then
            ' The spacing goes into 是否更新箍筋 only once the flag has been set by Hooppj.
            ishoophpj = "是否更新箍筋='" & SqlText(GFK.Hooppj) & "',"
        End If

        Dim str = " update gj_ins_slab set limbnum = '" & SqlText(GFK.LimbId) &
        "',leftsteel = '" & SqlText(GFK.Leftsteel) &
        "',centersteel = '" & SqlText(GFK.Centersteel) &
        "',rightsteel = '" & SqlText(GFK.Rightsteel) &
        "',bottomsteel = '" & SqlText(GFK.Bottomsteel) &
        "',sidesteel = '" & SqlText(GFK.Sidesteel) & "'," &
        ishoophpj &
        "tiepiece = '" & SqlText(GFK.Tiepiece) &
        "',leftencryptlentgh = '" & SqlText(GFK.Leftencryptlentgh) &
        "',rightencryptlentgh = '" & SqlText(GFK.Rightencryptlength) &
        "',leftencryptpj = '" & SqlText(GFK.Leftencryptpj) &
        "',rightencryptpj = '" & SqlText(GFK.Rightencryptpj) &
        "',secondwidth = '" & SqlText(GFK.Secondwidth) &
        "',additionhoop = '" & SqlText(GFK.Additionhoop) &
        "',hangsteel = '" & SqlText(GFK.Hangsteel) &
        "',ysteellen = '" & SqlText(GFK.Ysteellen) &
        "',ysteelhight = '" & SqlText(GFK.Ysteelhight) &
        "',addsteel = '" & SqlText(GFK.Addsteel) &
        "',addhoop = '" & SqlText(GFK.Addhoop) &
        "', LeftEleid = '" & GFK.LeftEleid &
        "', RightEleid = '" & GFK.RightEleid &
        "', objebt = '" & GFK.Objebt &
        "',ks = '" & SqlText(GFK.Kh) &
        "',fid = '" & SqlText(GFK.Fid) &
        "',rightType = '" & GFK.SideUpdate &
        "' where id=" & GFK.Id & ""

        ' Parameters are cleared, so no values left over from an earlier query accompany this
        ' statement.
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(str, True)

    End Sub

    Public Function GetFk() As GirderFKModel
        ' In edit mode the model from the constructor is returned untouched, and any later edits
        ' are not included.
        If IsEdit = 1 Then
            Return FKModel
        Else
            ' Only the fields assigned below are carried into the new model; the rest keep
            ' GirderFKModel defaults.
            Dim GFK As New GirderFKModel
            GFK.isEdit = IsEdit
            GFK.LimbNum = LimbId
            ' Left and right leg texts are turned back into ids through GetGirderLimbId.
            GFK.A3 = GetGirderLimbId(LeftLimbnum)
            GFK.A4 = GetGirderLimbId(RightLimbnum)
            GFK.Bottomsteel = Bottomsteel
            GFK.Centersteel = Centersteel
            GFK.Rightsteel = Rightsteel
            GFK.Leftsteel = Leftsteel
            GFK.Sidesteel = Sidesteel
            GFK.Tiepiece = Tiepiece
            GFK.Hangsteel = Hangsteel
            GFK.Additionhoop = Additionhoop
            GFK.Hooppj = Hooppj
            GFK.Leftencryptpj = Leftencryptpj
            GFK.Rightencryptpj = Rightencryptpj
            GFK.Leftencryptlentgh = Leftencryptlentgh
            GFK.Rightencryptlentgh = Rightencryptlength

            Return GFK
        End If

    End Function

    ''' <summary>
    ''' The text goes to LimbBaseClass.GetGirderLimbId in a local variable, and that variable is
    ''' returned, so any change that call makes by reference becomes the result.
    ''' </summary>
    Private Function GetGirderLimbId(limbValue As String) As String
        Dim rfId As String = limbValue
        LimbBaseClass.GetGirderLimbId(rfId)

        Return rfId
    End Function


End Class
