' A dialog that takes a rib spec and a hanging-hole spec from two combo boxes and turns the
' selected model groups into an edit request for an external event handler. On OK, it first
' detaches each selected rib group from its parent beam's conid list. For a selected group that is
' not a rib, it instead collects the model groups named by that group's node parameter that are
' ribs. It then maps each selected group's parent beam to the rib whose id is stored in its
' TypeMark. The results and the parsed hole values are copied onto m_Handler, and the form closes
' before m_ExEvent is raised; list, m_Handler and m_ExEvent must be set before OK is pressed.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports Func
Imports RebarFunc
Imports RevitLib.RevitDBOClass
Imports RegexLib
Public Class UpdateGirderDj
    Public djvalue As String = Nothing
    Public gjValue As String = Nothing

    ''' <summary>
    ''' Selected references, read by both loops in btnOk_Click, so this must be assigned before OK
    ''' or list.Count fails.
    ''' </summary>
    Public list As IList(Of Reference) = Nothing
    ''' <summary>
    ''' Receives every result of btnOk_Click as fields before m_ExEvent is raised.
    ''' </summary>
    Public m_Handler As NewDjtEventHandler '外部事件处理
    Public m_ExEvent As ExternalEvent '用于触发外部事件
    Public commandData As ExternalCommandData = Nothing '初始化
    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' 更新底肋挂接信息
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        Dim ElevationDic As New Dictionary(Of String, List(Of Line))
        ' An empty string is substituted when a combo's Text is Nothing, so the FonValue
        ' concatenation below always joins two strings.
        djvalue = IIf(Me.cmbdj.Text Is Nothing, "", Me.cmbdj.Text)
        gjValue = IIf(Me.cmbGJKJ.Text Is Nothing, "", Me.cmbGJKJ.Text)
        DialogResult = DialogResult.OK
        Dim Editlist As New List(Of ElementId) '编辑梁集合
        Dim Editdic As New Dictionary(Of ElementId, Collection) '编辑梁集合
        Dim EditDicEle As New Dictionary(Of Element, Element)   '梁-底矩形
        '分配底肋节点为新的父构件梁集合
        For i As Integer = 0 To list.Count - 1
            Dim girderGroup As Element = doc.GetElement(list(i).ElementId) '节点组
            If girderGroup Is Nothing Then Continue For
            If TypeOf (girderGroup) Is Group Then

                Dim ParentJDId As Integer
                Dim TypeMark As String

                '创建节点组
                Dim CateId As String = GetPropertyValue(girderGroup, "RebarCode", m_doc)
                ' Selected group is not a rib: its node parameter holds a group name, and each
                ' model group with that name whose RebarCode marks a rib is queued for editing;
                ' the selected group itself is not queued.
                If CateId <> FamilyInstancename.底肋 Then
                    Dim GirderJdEle = girderGroup.Parameter(CType(-1133503, BuiltInParameter)) '节点属性
                    If GirderJdEle Is Nothing Then Continue For
                    Dim GirderJdEleTypeName As String = GirderJdEle.AsString() ' 梁节点类型名称
                    '遍历所有节点，节点Name=GirderJdEleTypeName,RebarCode=JD则认为其是父构件梁节点组

                    Dim GlobalJdList As List(Of Element) = (New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_IOSModelGroups)).ToList()
                    For j As Integer = 0 To GlobalJdList.Count - 1
                        If GlobalJdList(j).Name = GirderJdEleTypeName Then
                            If GetPropertyValue(GlobalJdList(j), "RebarCode", m_doc) = FamilyInstancename.底肋 Then
                                Editlist.Add(GlobalJdList(j).Id)
                            End If
                        End If
                    Next
                Else
                    ' Rib group: its own entry is removed from its parent beam's conid list and it
                    ' is queued. The parent is only looked up when ParentJDId is numeric;
                    ' otherwise the group is queued without touching any parent.
                    Dim ParentJDIdStr As String = GetPropertyValue(girderGroup, "ParentJDId", m_doc) '父构件梁Id
                    TypeMark = GetPropertyValue(girderGroup, "TypeMark", m_doc)     '连接信息
                    Dim ZTEle As Element = Nothing
                    If ParentJDIdStr IsNot Nothing AndAlso ParentJDIdStr <> "" AndAlso IsNumeric(ParentJDIdStr) Then
                        ParentJDId = CInt(ParentJDIdStr)
                        ZTEle = m_doc.GetElement(New ElementId(ParentJDId))
                    End If
                    If ZTEle IsNot Nothing Then
                        Try
                            Dim ztconid As String = GetPropertyValue(ZTEle, "conid", m_doc)
                            Dim strBx As String = ztconid '主体下肋信息
                            Dim strBx1 As String = (TypeMark + "&" + girderGroup.Id.ToString)
                            ' Remove every entry equal to it and join the rest with "||". Example:
                            ' conid "5&101||7&102" with TypeMark 5 and node
                            ' 101 becomes "7&102".
                            Dim parts As New List(Of String)(strBx.Split(New String() {"||"}, StringSplitOptions.None))
                            parts.RemoveAll(Function(p) p = strBx1)
                            strBx = String.Join("||", parts)
                            SetPropertyValue(ZTEle, "conid", strBx, doc)
                        Finally
                        End Try
                    End If
                    Editlist.Add(girderGroup.Id)
                End If
            End If
        Next
        '为底矩形获取底肋信息
        For i As Integer = 0 To list.Count - 1
            Dim ZTGroup As Element = Nothing
            Dim DJGroup As Element = Nothing
            Dim JDgroup As Element = Nothing
            Dim girderGroup As Element = m_doc.GetElement(list(i).ElementId)
            If girderGroup Is Nothing Then Continue For
            If TypeOf (girderGroup) Is Group Then
                '创建节点组
                JDgroup = girderGroup
                '梁
                Dim ParentJDId As String = GetPropertyValue(JDgroup, "ParentJDId", m_doc) '父构件梁Id
                If ParentJDId IsNot Nothing AndAlso ParentJDId <> "" AndAlso IsNumeric(ParentJDId) Then
                    ZTGroup = m_doc.GetElement(New ElementId(CInt(ParentJDId)))
                End If
                '底肋
                Dim DJiD As String = GetPropertyValue(JDgroup, "TypeMark", m_doc) '底肋Id
                If DJiD IsNot Nothing AndAlso DJiD <> "" AndAlso IsNumeric(DJiD) Then
                    DJGroup = m_doc.GetElement(New ElementId(CInt(DJiD)))
                End If
                If DJGroup Is Nothing Then Continue For
                '底肋-梁
                If ZTGroup IsNot Nothing Then
                    ' EditDicEle keeps one rib per parent beam. Editdic
                    ' below merges such duplicates instead.
                    EditDicEle(ZTGroup) = DJGroup
                    ' Example: selecting R1, R2, then R1 again, all under parent P, gives
                    ' Editdic(P.Id) = {R1, R2}, because the id-string key drops the repeat, while
                    ' EditDicEle(P) ends as R1, the last one seen.
                    If Editdic.ContainsKey(ZTGroup.Id) Then
                        Dim coll As Collection = Editdic(ZTGroup.Id)
                        If Not coll.Contains(DJGroup.Id.ToString) Then
                            coll.Add(DJGroup, DJGroup.Id.ToString)
                        End If
                    Else
                        Dim cll As New Collection
                        cll.Add(DJGroup, DJGroup.Id.ToString)
                        Editdic.Add(ZTGroup.Id, cll)
                    End If
                End If
            End If
        Next

        '发送事件
        m_Handler.m_Event = EnumGirderEvent.AddDJImg '设置执行事件
        m_Handler.Editlist = Editlist '设置编辑梁集合
        m_Handler.AddKJ = gjValue
        m_Handler.djValue = djvalue
        m_Handler.dic = Editdic
        ' Both texts joined with "||", so "X" and "Y" give "X||Y"; an empty spec still leaves the
        ' separator.
        m_Handler.FonValue = djvalue + "||" + gjValue
        '设置挂接孔径
        Dim st As Integer = 0
        ' GJGs stays 0 when the hole text is empty or the parsed result has no Gjkj key; Cksl,
        ' when present, goes to GJzs independently.
        If gjValue Is Nothing OrElse gjValue.Length = 0 Then
            st = 0
        Else
            Dim dic As Dictionary(Of String, String) = RegexClass.GetGirderDjParam(gjValue)
            If dic.ContainsKey("Gjkj") Then
                st = dic("Gjkj")
            End If
            '如果有槽口信息
            If dic.ContainsKey("Cksl") Then
                m_Handler.GJzs = dic("Cksl")
            End If
        End If
        m_Handler.GJGs = st
        m_Handler.Editlist = Editlist
        m_Handler.EditDic = EditDicEle
        m_Handler.IsEdit = True '设置为编辑模式
        ' The caller sees Cancel even on this path, replacing the OK set earlier; the edit
        ' proceeds only through the raised event.
        DialogResult = DialogResult.Cancel
        Me.Close()
        ' Raised after Close, so the dialog is already gone when Revit later runs the handler.
        m_ExEvent.Raise()
    End Sub
    Private Sub cmbdj_TextChanged(sender As System.Windows.Forms.ComboBox, e As System.EventArgs) Handles cmbdj.TextChanged
        ' Normalises typed spec text: it is upper-cased and "×" becomes "*", so later parsing sees
        ' one multiplication sign.
        Dim strWidth As String = sender.Text.ToUpper()
        strWidth = strWidth.Replace("×", "*")
        ' Writing the normalised text back moves the caret, hence the reset on the next line.
        sender.Text = strWidth
        sender.SelectionStart = sender.Text.Length '设置光标的位置到文本尾   
    End Sub
    Private Sub cmbGJKJ_TextChanged(sender As Object, e As System.EventArgs) Handles cmbGJKJ.TextChanged
        ' Same normalisation as cmbdj_TextChanged, applied to the hole spec that GetGirderDjParam
        ' later parses.
        Dim strWidth As String = sender.Text.ToUpper()
        strWidth = strWidth.Replace("×", "*")
        sender.Text = strWidth
        sender.SelectionStart = sender.Text.Length '设置光标的位置到文本尾

    End Sub

    Private Sub cmbdj_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbdj.SelectedIndexChanged

    End Sub
    Private Sub UpdateGirderDj_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    End Sub
    Private Sub GroupBox2_Enter(sender As System.Object, e As System.EventArgs) Handles GroupBox2.Enter
    End Sub
End Class
