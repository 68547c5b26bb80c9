' Holds one row of a wall-opening reinforcement table as text: the opening type, the X, Y and D
' size ranges, the wall thickness range, and the rebar and concealed-beam settings. The
' ComponentModel attributes control how the properties appear in a property grid. Each setter
' validates and normalizes the typed value; when it rejects a value, it shows a message box and
' keeps the old value. The size and thickness setters also compare against the other rows in the
' shared listSte, so rows of the same opening type do not claim overlapping ranges.
' LoadWallHoleFromDB builds rows from DataRows, and InsertWallHoleFromDB writes a row back.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports RebarEngine
Imports RegexLib

Public Class WallHoleConfigurationClass
    ''' <summary>
    ''' Shared list of the rows being edited, read by every cross-row overlap check. When it is
    ''' Nothing or empty, those checks accept any value, so it must hold the rows for the overlap
    ''' rules to take effect.
    ''' </summary>
    Public Shared listSte As List(Of WallHoleConfigurationClass) = Nothing

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Writes type-dependent defaults straight into the fields, bypassing setter validation.
    ''' Circular openings get inclined rebar switched on and ring rebar off. Other types get side
    ''' and inclined rebar off and leave ring rebar at its empty default. Sizes and thickness start
    ''' empty, and the limb count starts at GradeDefineNormal.Two in both branches.
    ''' </summary>
    Public Sub New(ByVal xh As Integer, ByVal holeType As String)
        _xh = xh
        _holeType = holeType
        If holeType = HoleTypeDefine.Circular Then
            _holeSideRebar = HoleRebarConstValue.NoneRebar
            _inclinedRebar = HoleRebarConstValue.YesRebar
            _ringRebar = HoleRebarConstValue.NoneRebar
            _beamHeight = ""
            _beamLongitudinal = ""
            _beamStirrup = ""
            _limbNum = GradeDefineNormal.Two
        Else
            _holeSideRebar = HoleRebarConstValue.NoneRebar
            _inclinedRebar = HoleRebarConstValue.NoneRebar
            _beamHeight = ""
            _beamLongitudinal = ""
            _beamStirrup = ""
            _limbNum = GradeDefineNormal.Two
        End If

    End Sub
    ''' <summary>
    ''' Copies the type, thickness and rebar settings from a template row under a new serial number.
    ''' The X, Y and D sizes are not copied and start empty, so the copy claims no size range yet.
    ''' </summary>
    Public Sub New(ByVal xh As Integer, ByVal cfgClass As WallHoleConfigurationClass)
        _xh = xh
        _holeType = cfgClass.HoleType
        _thickness = cfgClass.Thickness
        _holeSideRebar = cfgClass.HoleSideRebar
        _inclinedRebar = cfgClass.InclinedRebar
        _ringRebar = cfgClass.RingRebar
        _beamHeight = cfgClass.BeamHeight
        _beamLongitudinal = cfgClass.BeamLongitudinal
        _beamStirrup = cfgClass.BeamStirrup
        _limbNum = cfgClass.LimbNum
    End Sub

    ''' <summary>
    ''' Reads each column straight into the fields via ToString and skips every setter check, so
    ''' stored values load as they are and no message boxes appear.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        _xh = CInt(dr("XH"))
        _holeType = dr("HOLE_TYPE").ToString
        _holeSize_X = dr("HOLE_SIZE_X").ToString
        _holeSize_Y = dr("HOLE_SIZE_Y").ToString
        _holeSize_D = dr("HOLE_SIZE_D").ToString
        _thickness = dr("THICKNESS").ToString
        _holeSideRebar = dr("HOLE_SIDE_REBAR").ToString
        _inclinedRebar = dr("INCLINED_REBAR").ToString
        _ringRebar = dr("RING_REBAR").ToString

        _beamHeight = dr("BEAM_HEIGHT").ToString
        _beamLongitudinal = dr("BEAM_LONGITUDINAL").ToString
        _beamStirrup = dr("BEAM_STIRRUP").ToString
        _limbNum = dr("LIMB_NUM").ToString
    End Sub


#Region "属性"


    Dim _xh As Integer = 0
    ''' <summary>
    ''' Read-only in the property grid. The overlap checks also use this serial number to recognise
    ''' and skip this row inside listSte.
    ''' </summary>
    <[ReadOnly](True)>
    <Browsable(True)>
    <DisplayName("序号")>
    Public Property Xh As Integer
        Get
            Return _xh
        End Get
        Set(ByVal value As Integer)
            If _xh = value Then Exit Property
            _xh = value
        End Set
    End Property

    ''' <summary>
    ''' No validation here: changing the type does not re-check the existing sizes against rows of
    ''' the new type.
    ''' </summary>
    Dim _holeType As String = ""
    <DisplayName("洞口类型")>
    <Browsable(True)>
    Public Property HoleType As String
        Get
            Return _holeType
        End Get
        Set(ByVal value As String)
            _holeType = value
        End Set
    End Property

    Dim _holeSize_X As String = ""
    <DisplayName("洞口尺寸X(mm)")>
    <Browsable(True)>
    Public Property HoleSize_X As String
        Get
            Return _holeSize_X
        End Get
        Set(ByVal value As String)
            ' IsEffectiveHoleSize takes value ByRef and rewrites it into the normalized "a~b"
            ' form, so the overlap check and the stored field both see the cleaned text.
            If Not IsEffectiveHoleSize(value) Then
                MsgBox(Str_HoleRangeHint, vbInformation, strInfor)
                Exit Property
            End If
            ' The overlap check runs only after format validation, because JudgeTwoRange splits on
            ' a single tilde and parses both ends with CDbl.
            If Not IsEffectiveHoleSizeX(value) Then
                MsgBox(Str_SizeRepeatHint, vbInformation, strInfor)
                Exit Property
            End If
            _holeSize_X = value
        End Set
    End Property
    Dim _holeSize_Y As String = ""
    <DisplayName("洞口尺寸Y(mm)")>
    <Browsable(True)>
    Public Property HoleSize_Y As String
        Get
            Return _holeSize_Y
        End Get
        Set(ByVal value As String)
            ' Same two-step order as HoleSize_X: normalize and range-check first, then test for
            ' overlap with rows sharing this X.
            If Not IsEffectiveHoleSize(value) Then
                MsgBox(Str_HoleRangeHint, vbInformation, strInfor)
                Exit Property
            End If
            If Not IsEffectiveHoleSizeY(value) Then
                MsgBox(Str_SizeRepeatHint, vbInformation, strInfor)
                Exit Property
            End If
            _holeSize_Y = value
        End Set
    End Property
    Dim _holeSize_D As String = ""
    <DisplayName("洞口尺寸D(mm)")>
    <Browsable(True)>
    Public Property HoleSize_D As String
        Get
            Return _holeSize_D
        End Get
        Set(ByVal value As String)
            ' Same two-step order for circular diameters; the overlap test covers every same-type,
            ' same-thickness row.
            If Not IsEffectiveHoleSize(value) Then
                MsgBox(Str_HoleRangeHint, vbInformation, strInfor)
                Exit Property
            End If
            If Not IsEffectiveHoleSizeD(value) Then
                MsgBox(Str_SizeRepeatHint, vbInformation, strInfor)
                Exit Property
            End If
            _holeSize_D = value
        End Set
    End Property

    Dim _thickness As String = ""
    <Browsable(True)>
    <DisplayName("墙厚(mm)")>
    Public Property Thickness As String
        Get
            Return _thickness
        End Get
        Set(ByVal value As String)
            If Not IsEffectiveThickness(value) Then
                MsgBox(Str_RangeHint, vbInformation, strInfor)
                Exit Property
            End If

            ' Format is checked first so IsEffectiveNotRepeatThickness compares normalized text.
            ' Code 1 means the range overlaps a different thickness range of the same type. Code 2
            ' means an identical thickness already exists with an overlapping size.
            Select Case IsEffectiveNotRepeatThickness(value)
                Case 1
                    MsgBox(Str_holeRepeatHint, vbInformation, strInfor)
                    Exit Property
                Case 2
                    MsgBox(Str_SizeRepeatHint, vbInformation, strInfor)
                    Exit Property
            End Select
            _thickness = value


        End Set
    End Property
    ''' <summary>
    ''' Collects the other rows of listSte with the same opening type and exactly the same thickness
    ''' text. Matching relies on the thickness setter's normalization, and a blank thickness matches
    ''' other blank ones. Any row sharing this Xh is taken to be this row and skipped.
    ''' </summary>
    Private Sub GetTheSameTypeAndThicknessObj(ByRef tempListCfg As List(Of WallHoleConfigurationClass))
        tempListCfg = New List(Of WallHoleConfigurationClass)
        For Each item As WallHoleConfigurationClass In listSte
            If item.HoleType <> Me.HoleType Then
                Continue For
            End If
            If item.Xh = Xh Then
                Continue For
            End If
            If item.Thickness <> Me.Thickness Then
                Continue For
            End If
            tempListCfg.Add(item)
        Next
    End Sub
    ''' <summary>
    ''' Same filter without the thickness condition, used while the thickness itself is being
    ''' validated.
    ''' </summary>
    Private Sub GetTheSameTypeObj(ByRef tempListCfg As List(Of WallHoleConfigurationClass))
        tempListCfg = New List(Of WallHoleConfigurationClass)
        For Each item As WallHoleConfigurationClass In listSte
            If item.HoleType <> Me.HoleType Then
                Continue For
            End If
            If item.Xh = Xh Then
                Continue For
            End If
            tempListCfg.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Rows whose X equals the new value exactly are set aside; for every other row, one overlap is
    ''' enough to reject. If any exact-X rows exist, that result is dropped and the answer depends
    ''' only on whether this row's current Y overlaps theirs. Example: a row with X 0~500 and Y
    ''' 0~300 exists. A new X of 0~500 passes if this row's Y is 300~600 and fails if it is 200~400.
    ''' A new X of 400~800 fails outright.
    ''' </summary>
    Private Function IsEffectiveHoleSizeX(ByVal value As String) As Boolean
        If String.IsNullOrWhiteSpace(value) Then
            Return True
        End If

        If listSte Is Nothing OrElse listSte.Count = 0 Then
            Return True
        End If
        Dim tempListCfg As List(Of WallHoleConfigurationClass) = Nothing
        GetTheSameTypeAndThicknessObj(tempListCfg)
        Dim i As Integer = 0
        Dim tempList As New List(Of WallHoleConfigurationClass)


        ' Stays True until the first overlapping, non-identical X range is found; after that,
        ' further rows are only collected, not re-tested.
        Dim planType As Boolean = True '分区
        While i < tempListCfg.Count
            Dim item As WallHoleConfigurationClass = tempListCfg(i)
            If item.HoleSize_X = value Then
                tempList.Add(item)
            Else
                If planType Then
                    If JudgeTwoRange(item.HoleSize_X, value) = False Then
                        planType = False
                    End If
                End If
            End If
            i += 1
        End While

        Dim flag As Boolean = True
        If tempList.Count > 0 Then
            For Each item As WallHoleConfigurationClass In tempList
                ' Compares against this row's stored Y, not an incoming value. A blank Y makes
                ' JudgeTwoRange return True, so the X is then accepted.
                If JudgeTwoRange(item.HoleSize_Y, HoleSize_Y) = False Then
                    flag = False
                    Exit For
                End If
            Next
        Else
            flag = planType
        End If

        Return flag
    End Function
    ''' <summary>
    ''' Checks a new Y range only against same-type, same-thickness rows whose X equals this row's X
    ''' exactly. Rows with a different X never block Y, and with no X set every Y is accepted.
    ''' </summary>
    Private Function IsEffectiveHoleSizeY(ByVal value As String) As Boolean

        If String.IsNullOrWhiteSpace(value) Then
            Return True
        End If

        If listSte Is Nothing OrElse listSte.Count = 0 Then
            Return True
        End If
        If String.IsNullOrWhiteSpace(HoleSize_X) Then
            Return True
        End If

        Dim tempListCfg As List(Of WallHoleConfigurationClass) = Nothing
        GetTheSameTypeAndThicknessObj(tempListCfg)
        Dim i As Integer = 0
        Dim tempList As New List(Of WallHoleConfigurationClass)


        While i < tempListCfg.Count
            Dim item As WallHoleConfigurationClass = tempListCfg(i)
            If item.HoleSize_X = HoleSize_X Then
                tempList.Add(item)
            End If
            i += 1
        End While

        Dim planType As Boolean = True

        If tempList.Count > 0 Then
            For Each item As WallHoleConfigurationClass In tempList
                If JudgeTwoRange(item.HoleSize_Y, value) = False Then
                    planType = False
                    Exit For
                End If
            Next
        End If


        Return planType
    End Function
    ''' <summary>
    ''' Circular sizes have no paired dimension, so a new D is rejected if it overlaps the D of any
    ''' same-type, same-thickness row. Rows with a blank D never block it.
    ''' </summary>
    Private Function IsEffectiveHoleSizeD(ByVal value As String) As Boolean

        If String.IsNullOrWhiteSpace(value) Then
            Return True
        End If

        If listSte Is Nothing OrElse listSte.Count = 0 Then
            Return True
        End If

        Dim tempListCfg As List(Of WallHoleConfigurationClass) = Nothing
        GetTheSameTypeAndThicknessObj(tempListCfg)


        Dim planType As Boolean = True

        For Each item As WallHoleConfigurationClass In tempListCfg
            If JudgeTwoRange(item.HoleSize_D, value) = False Then
                planType = False
                Exit For
            End If
        Next


        Return planType
    End Function
    ''' <summary>
    '''     '0 结果有效
    '''     '1 墙厚重复
    '''     '2 墙厚不重叠 尺寸重复
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Private Function IsEffectiveNotRepeatThickness(ByVal value As String) As Integer
        If String.IsNullOrWhiteSpace(value) Then
            Return 0
        End If

        If listSte Is Nothing OrElse listSte.Count = 0 Then
            Return 0
        End If
        Dim tempListCfg As List(Of WallHoleConfigurationClass) = Nothing
        GetTheSameTypeObj(tempListCfg)
        Dim i As Integer = 0
        Dim tempList As New List(Of WallHoleConfigurationClass)


        Dim isEffective As Integer = 0 '分区
        ' First pass over same-type rows: identical thickness strings are collected, and the first
        ' overlapping different range sets code 1. Example: rows 0~200 and 200~300 exist. A new
        ' 150~250 overlaps 200~300 and, with no identical match, returns 1.
        While i < tempListCfg.Count
            Dim item As WallHoleConfigurationClass = tempListCfg(i)
            If item.Thickness = value Then
                tempList.Add(item)
            Else
                If isEffective = 0 Then
                    If JudgeTwoRange(item.Thickness, value) = False Then
                        isEffective = 1
                    End If
                End If
            End If
            i += 1
        End While

        If tempList.Count <= 0 Then
            Return isEffective
        End If
        ' Once an identical thickness exists, any code 1 from other ranges is discarded and the
        ' result comes only from the size comparison below.
        isEffective = 0
        If HoleType = HoleTypeDefine.Circular Then
            ' A blank D leaves the result at 0; otherwise any overlap with an identical-thickness
            ' row gives code 2.
            If Not String.IsNullOrWhiteSpace(HoleSize_D) Then
                '判断尺寸
                For Each item As WallHoleConfigurationClass In tempList
                    If JudgeTwoRange(item.HoleSize_D, HoleSize_D) = False Then
                        isEffective = 2
                        Exit For
                    End If
                Next
            End If

        Else
            ' For non-circular holes, X is checked against the same-type entries with the identical
            ' thickness in tempList, and Y only against those whose X is identical. If Y is blank, the X result is
            ' returned as it stands.
            If Not String.IsNullOrWhiteSpace(HoleSize_X) Then
                i = 0
                isEffective = 0
                Dim tempList2 As New List(Of WallHoleConfigurationClass)
                While i < tempList.Count
                    Dim item As WallHoleConfigurationClass = tempList(i)
                    If item.HoleSize_X = HoleSize_X Then
                        tempList2.Add(item)
                    Else
                        If isEffective = 0 Then
                            If JudgeTwoRange(item.HoleSize_X, HoleSize_X) = False Then
                                isEffective = 2
                            End If
                        End If
                    End If
                    i += 1
                End While

                If tempList2.Count > 0 Then
                    If String.IsNullOrWhiteSpace(HoleSize_Y) Then
                        Return isEffective
                    End If
                    '判断尺寸Y
                    For Each item As WallHoleConfigurationClass In tempList2
                        If JudgeTwoRange(item.HoleSize_Y, HoleSize_Y) = False Then
                            isEffective = 2
                            Exit For
                        End If
                    Next

                End If
            End If
        End If

        Return isEffective
    End Function

    ''' <summary>
    ''' Returns True when two "a~b" ranges do not overlap or either is blank. Returns False when
    ''' they overlap or either lacks exactly one tilde. The three tests catch the second range
    ''' starting inside the first, ending inside it, or containing the first's start. Starts are
    ''' inclusive and ends exclusive, so ranges that only touch pass. Example: 100~200 and 200~300
    ''' give True; 100~200 and 150~250 give False, since 150 lies in [100,200).
    ''' </summary>
    Private Function JudgeTwoRange(ByVal range1 As String, ByVal range2 As String) As Boolean

        If String.IsNullOrWhiteSpace(range1) Then
            Return True
        End If

        If String.IsNullOrWhiteSpace(range2) Then
            Return True
        End If

        Dim vr1 As String() = range1.Split("~"c)
        Dim vr2 As String() = range2.Split("~"c)
        If vr1.Length <> 2 OrElse vr2.Length <> 2 Then
            Return False
        End If

        Dim reValue As Boolean = True
        '第二区间包含第一区间
        If CDbl(vr2(0)) >= CDbl(vr1(0)) AndAlso CDbl(vr2(0)) < CDbl(vr1(1)) Then
            reValue = False
        ElseIf CDbl(vr2(1)) > CDbl(vr1(0)) AndAlso CDbl(vr2(1)) <= CDbl(vr1(1)) Then

            reValue = False
        ElseIf CDbl(vr1(0)) >= CDbl(vr2(0)) AndAlso CDbl(vr1(0)) < CDbl(vr2(1)) Then

            reValue = False
        End If

        Return reValue
    End Function

    Dim _holeSideRebar As String = "" '洞口每侧加筋
    <DisplayName("洞口每侧加筋")>
    <Browsable(True)>
    Public Property HoleSideRebar As String
        Get
            Return _holeSideRebar
        End Get
        Set(ByVal value As String)
            ' CkHoleSteel normalizes value ByRef and shows its own message on failure, so the
            ' setter only has to exit.
            If Not CkHoleSteel(value, {HoleSteelRegexKey}, Str_valueHint) Then
                Exit Property
            End If
            _holeSideRebar = value
        End Set
    End Property

    Dim _inclinedRebar As String = "" '斜加筋
    <DisplayName("斜加筋")>
    <Browsable(True)>
    Public Property InclinedRebar As String
        Get
            Return _inclinedRebar
        End Get
        Set(ByVal value As String)
            If Not CkHoleSteel(value, {HoleSteelRegexKey}, Str_valueHint) Then
                Exit Property
            End If
            _inclinedRebar = value
        End Set
    End Property
    Dim _ringRebar As String = "" '环形加筋
    <DisplayName("环形加筋")>
    <Browsable(True)>
    Public Property RingRebar As String
        Get
            Return _ringRebar
        End Get
        Set(ByVal value As String)
            ' Same pattern as the other hole rebar settings but with its own hint text.
            If Not CkHoleSteel(value, {HoleSteelRegexKey}, Str_valueHint_Ring) Then
                Exit Property
            End If
            _ringRebar = value
        End Set
    End Property

    Dim _beamHeight As String = "" '补强暗梁高度
    <Browsable(True)>
    <DisplayName("补强暗梁高度")>
    Public Property BeamHeight As String
        Get
            Return _beamHeight
        End Get
        Set(ByVal value As String)
            ' Blank clears the height; otherwise the re-formatted integer produced by
            ' IsEffectiveBeamHeight is stored.
            If Not IsEffectiveBeamHeight(value) Then
                MsgBox(Str_IntVal_Range1000, vbInformation, strInfor)
                Exit Property
            End If

            _beamHeight = value
        End Set
    End Property


    Dim _beamLongitudinal As String = "" '补强暗梁插筋
    <DisplayName("补强暗梁插筋")>
    <Browsable(True)>
    Public Property BeamLongitudinal As String
        Get
            Return _beamLongitudinal
        End Get
        Set(ByVal value As String)
            If Not CkHoleSteel(value, {BeamSteelRegexKey}, Str_valueHint2) Then
                Exit Property
            End If
            _beamLongitudinal = value
        End Set
    End Property

    Dim _beamStirrup As String = "" '补强暗梁箍筋
    <Browsable(True)>
    <DisplayName("补强暗梁箍筋")>
    Public Property BeamStirrup As String
        Get
            Return _beamStirrup
        End Get
        Set(ByVal value As String)
            ' A stirrup value passes if either the beam-rebar pattern or the stirrup pattern
            ' matches, tried in that order.
            If Not CkHoleSteel(value, {BeamSteelRegexKey, StirrupRegexKey}, Str_valueHint3) Then
                Exit Property
            End If
            _beamStirrup = value
        End Set
    End Property


    Dim _limbNum As String = "" '肢数 默认2
    <Browsable(True)>
    <DisplayName("肢数")>
    Public Property LimbNum As String
        Get
            Return _limbNum
        End Get
        Set(ByVal value As String)
            ' Blank clears the limb count; otherwise the integer text from IsEffectiveLimbNum is
            ' stored.
            If Not IsEffectiveLimbNum(value) Then
                MsgBox(Str_IntVal_Range2_10, vbInformation, strInfor)
                Exit Property
            End If
            _limbNum = value
        End Set
    End Property

#End Region

#Region "验证方法"

    ''' <summary>
    ''' Accepts blank, or "a~b" with whole numbers from 0 to 100000 and a &lt; b, after trimming
    ''' spaces and turning a full-width tilde into "~". On success value is rebuilt from the parsed
    ''' integers, e.g. " 0100～200 " becomes "100~200". Fractions fail the CDbl-versus-CInt
    ''' comparison, so "100.5~200" is rejected. "300~300" fails because the start must be strictly
    ''' smaller.
    ''' </summary>
    Private Function IsEffectiveHoleSize(ByRef value As String) As Boolean

        value = value.Trim(" "c).Replace("～", "~")
        If String.IsNullOrWhiteSpace(value) Then
            Return True
        End If

        Dim newArr As String() = value.Split("~"c)
        If newArr Is Nothing OrElse newArr.Count <> 2 Then
            Return False
        End If
        Dim value1 As String = newArr(0)
        Dim value2 As String = newArr(1)
        If Not IsNumeric(value1) OrElse Not IsNumeric(value2) Then
            Return False
        End If

        If CDbl(value1) <> CInt(value1) OrElse CDbl(value2) <> CInt(value2) Then
            Return False
        End If
        Dim dbl1 As Integer = CInt(value1)
        Dim dbl2 As Integer = CInt(value2)
        If dbl1 < 0 OrElse dbl1 > 100000 OrElse dbl2 < 0 OrElse dbl2 > 100000 Then
            Return False
        End If

        If dbl1 >= dbl2 Then
            Return False
        End If

        value = dbl1 & "~" & dbl2

        Return True
    End Function


    ''' <summary>
    ''' Same rules and rewriting as IsEffectiveHoleSize, with an upper bound of 10000 instead of
    ''' 100000.
    ''' </summary>
    Private Function IsEffectiveThickness(ByRef value As String) As Boolean

        value = value.Trim(" "c).Replace("～", "~")
        If String.IsNullOrWhiteSpace(value) Then
            Return True
        End If

        Dim newArr As String() = value.Split("~"c)
        If newArr Is Nothing OrElse newArr.Count <> 2 Then
            Return False
        End If
        Dim value1 As String = newArr(0)
        Dim value2 As String = newArr(1)
        If Not IsNumeric(value1) OrElse Not IsNumeric(value2) Then
            Return False
        End If
        If CDbl(value1) <> CInt(value1) OrElse CDbl(value2) <> CInt(value2) Then
            Return False
        End If

        Dim dbl1 As Integer = CInt(value1)
        Dim dbl2 As Integer = CInt(value2)

        If dbl1 < 0 OrElse dbl1 > 10000 OrElse dbl2 < 0 OrElse dbl2 > 10000 Then
            Return False
        End If

        If dbl1 >= dbl2 Then
            Return False
        End If

        value = dbl1 & "~" & dbl2
        Return True
    End Function
    '暗梁高度：0<整数<=1000
    Private Function IsEffectiveBeamHeight(ByRef value As String) As Boolean
        value = value.Trim(" "c)
        If String.IsNullOrWhiteSpace(value) Then
            Return True
        End If
        Dim errMsg As String = ""
        ' The integer pattern must match before CInt runs, so text that is not an integer returns
        ' False instead of reaching the conversion.
        If Not RegexClass.Verify(IntRegexKey, value, errMsg) Then
            Return False
        End If
        Dim intValue As Integer = CInt(value)
        If intValue <= 0 OrElse intValue > 1000 Then
            Return False
        End If
        ' Rewrites value from the parsed integer, so the caller stores the canonical integer text.
        value = intValue.ToString
        Return True
    End Function
    '双肢数：2-10
    Private Function IsEffectiveLimbNum(ByRef value As String) As Boolean
        value = value.Trim(" "c)
        If String.IsNullOrWhiteSpace(value) Then
            Return True
        End If
        Dim errMsg As String = ""
        ' Same pattern check and rewriting as the beam height, but the range is 2 to 10 inclusive.
        If Not RegexClass.Verify(IntRegexKey, value, errMsg) Then
            Return False
        End If
        Dim intValue As Integer = CInt(value)
        If intValue < 2 OrElse intValue > 10 Then
            Return False
        End If
        value = intValue.ToString
        Return True
    End Function

    Public Function CkHoleSteel(ByRef newvalue As String, keys As String(), explain As String) As Boolean
        ' Upper-cases and trims the rebar text in place and turns a full-width tilde into "x".
        ' Because newvalue is ByRef, the calling setter stores this normalized form.
        newvalue = newvalue.ToUpper.Trim(" "c).Replace("～", "x")
        If String.IsNullOrWhiteSpace(newvalue) Then
            Return True
        End If
        Dim flag As Boolean = False
        ' Accepts on the first regex key that matches; only if none match is the explain text
        ' shown, once.
        For Each item As String In keys
            If VerifySteel(newvalue, item) Then
                flag = True
                Exit For
            End If
        Next
        If Not flag Then
            MsgBox(explain, vbInformation, strInfor)
        End If

        Return flag
    End Function


    ''' <summary>
    ''' Returns False only when the pattern fails on a non-empty value; an empty string passes even
    ''' though the pattern did not match it.
    ''' </summary>
    Public Shared Function VerifySteel(ByVal value As String, key As String) As Boolean

        Dim errMsg As String = ""
        If RegexClass.Verify(key, value.ToUpper(), errMsg) = False Then
            If value = "" Then
            Else
                Return False
            End If
        End If
        Return True
    End Function

#End Region

    Public Shared Sub LoadWallHoleFromDB(ByRef col As Microsoft.VisualBasic.Collection)
        ' col is replaced with a fresh collection first, so a missing data set, one with no
        ' tables, or an empty first table all leave the caller with an empty collection, not
        ' Nothing. Only the first table is read, one object per row.
        col = New Microsoft.VisualBasic.Collection
        Dim ds As DataSet = SqlRebarData.Load_tbl_ShaearWall_Hole_Configuration()
        If ds Is Nothing Then Exit Sub
        If ds.Tables.Count <= 0 Then Exit Sub
        If ds.Tables(0).Rows.Count <= 0 Then Exit Sub
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim newItem As New WallHoleConfigurationClass(ds.Tables(0).Rows(i))
            col.Add(newItem)
        Next
    End Sub
    Public Shared Sub InsertWallHoleFromDB(ByVal cfgClass As WallHoleConfigurationClass)
        ' Passes the current field values as stored, in the argument order the insert call takes;
        ' nothing is re-validated here.
        SqlRebarData.Insert_tbl_ShaearWall_Hole_Configuration(cfgClass.Xh, cfgClass.HoleType, cfgClass.HoleSize_X,
                                                              cfgClass.HoleSize_Y, cfgClass.HoleSize_D, cfgClass.Thickness,
                                                              cfgClass.HoleSideRebar, cfgClass.InclinedRebar,
                                                              cfgClass.RingRebar, cfgClass.BeamHeight,
                                                              cfgClass.BeamLongitudinal, cfgClass.BeamStirrup,
                                                              cfgClass.LimbNum
                                                              )
    End Sub

End Class
