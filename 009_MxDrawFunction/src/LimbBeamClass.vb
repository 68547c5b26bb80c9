''' <summary>
''' Builds a serializable beam limb from a parsed annotation object and a drawing block. The Ks mode
''' decides whether centralized top, bottom and side values or per-position steel values are copied.
''' A beam graph then comes from records loaded by a numeric limb id, or from defaults for
''' centralized annotation, and decides whether hoop and tie values are kept.
''' </summary>
<Serializable>
Public Class LimbBeamClass
    Inherits RebarEngine.LimbBeamClass
    Private _eleIns As RebarEngine.Calculate.CalBase = Nothing
    Public Sub New(pfClass As RebarFunc.NewPFBGCalss, eleObj As CadLib.GraphicsBlock, classType As String)
        Dim nowid = pfClass.LimbId
        ' A non-negative numeric id such as "5" is blanked here, so only a negative numeric id
        ' like "-3" keeps the id, name and loaded graph below.
        If IsNumeric(nowid) AndAlso nowid >= 0 Then
            nowid = ""
        End If
        _classType = classType
        _ks = pfClass.Ks
        If pfClass.Ks = "集中标注" Then
            _jzUp = pfClass.JzUp
            _jzDown = pfClass.JzDown
            _jzSide = pfClass.JzSide
            GetReverValue(_jzUp, _jzDown)
        Else
            _leftsteel = pfClass.Leftsteel
            _centersteel = pfClass.Centersteel
            _rightsteel = pfClass.Rightsteel
            _bottomsteel = pfClass.Bottomsteel
            _sidesteel = pfClass.Sidesteel
        End If

        If Not String.IsNullOrWhiteSpace(nowid) AndAlso IsNumeric(nowid) Then
            _id = nowid
            _name = pfClass.Limbnum
        End If
        _limbid = nowid
        _eleIns = RebarEngine.PubModule.CalDoc.CreateCalBase(pfClass.EleIns.Id.IntegerValue)
        _eleObj = eleObj
        _pubid = pfClass.Pubid
        ' IsNumeric("") is False, so a blanked id takes the default-graph branch.
        If IsNumeric(nowid) Then
            Dim zj As Collection = RebarEngine.LimbBaseClass.load_gj_ins_beam_gjzs_cj(nowid)
            Dim gj As Collection = load_gj_ins_beam_gjzs_gj(nowid)
            _beamGraph = New RebarEngine.BeamGraphyClass(zj, gj)
        Else
            If _ks = "集中标注" Then
                _beamGraph = RebarEngine.BeamGraphyClass.LoadDefaultBeamGraph(eleObj, JzUp, JzDown)
            End If
        End If
        If _beamGraph IsNot Nothing Then
            If _beamGraph.listGJ IsNot Nothing AndAlso _beamGraph.listGJ.Count > 0 Then
                _hooppj = pfClass.Hooppj
            End If
            If _beamGraph.listLJ IsNot Nothing AndAlso _beamGraph.listLJ.Count > 0 Then
                _tiepiece = pfClass.Tiepiece
            End If
        End If
    End Sub
    Private Sub GetReverValue(ByRef sbtcj As String, ByRef xbtcj As String)
        ' For a class type containing "基础", top and bottom swap: up "A" and down "B" become up "B"
        ' and down "A".
        If ClassType.Contains("基础") Then
            Dim temp = sbtcj
            sbtcj = xbtcj
            xbtcj = temp
        End If

    End Sub

    Public ReadOnly Property EleIns As RebarEngine.Calculate.CalBase
        Get
            Return _eleIns
        End Get
    End Property
End Class
