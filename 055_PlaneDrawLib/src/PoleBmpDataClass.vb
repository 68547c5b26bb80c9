' Holds the detail-drawing data for one level and type pair, and builds two summary strings once,
' in the constructor, so that components can be matched quickly when switching between them. Each
' CJinfo caption is counted, falling back to values parsed from Col when the caption is empty. The
' counts are joined as "count+text" terms, and the hoop text is taken either directly from Col or
' from hoopDic without duplicates.
Imports Autodesk.Revit.DB
Imports CadLib
Imports System.Drawing
Imports Dimension = CadLib.Dimension
Imports Point = CadLib.Point
Imports RebarEngine
''' <summary>
''' 柱表设计阶段大样图数据类
''' </summary>
Public Class PoleBmpDataClass
    Public lvlId As ElementId = Nothing
    Public typeId As ElementId = Nothing
    Public Col As New Collection
    Public jmObj As GraphicsBlock = Nothing
    Public dqxObjs() As GraphicsBlock = Nothing
    Public orderCjDic As New Dictionary(Of Integer, CJinfo)
    Public hoopDic As New Dictionary(Of Integer, List(Of HoopRebarInfo))
    Public bmp As Bitmap = Nothing
    '用于切换构件时快速查找
    Public CjValue As String = ""
    Public HoopValue As String = ""
    Sub New(lvlId As ElementId, typeId As ElementId, Col As Collection, jmObj As GraphicsBlock, dqxObjs() As GraphicsBlock, orderCjDic As Dictionary(Of Integer, CJinfo), hoopDic As Dictionary(Of Integer, List(Of HoopRebarInfo)))
        Me.lvlId = lvlId
        Me.typeId = typeId
        Me.Col = Col
        Me.jmObj = jmObj
        Me.dqxObjs = dqxObjs
        Me.orderCjDic = orderCjDic
        Me.hoopDic = hoopDic
        Dim cjInfoDic As New Dictionary(Of String, Integer)
        For Each item In orderCjDic
            Dim str = item.Value.cjCaption.info
            Dim jjstr = ""
            If str = "" Then
                ' jjstr is filled only for the "矩形" section. Otherwise it stays empty and the
                ' lookup below uses an empty key.
                If Col.Contains("JMXZ") AndAlso Col("JMXZ") = "矩形" Then
                    If item.Value.cjCaption.isjj = 1 Then jjstr = "Link1_jj"
                    If item.Value.cjCaption.isjj = 2 Then jjstr = "Link1_bcgj"
                    If item.Value.cjCaption.isjj = 3 Then jjstr = "Link1_hcgj"
                End If
                Dim cjbg = ""
                If Col.Contains(jjstr) Then
                    cjbg = Col(jjstr)
                End If
                ' A non-empty Link1_zxgj value overrides whatever the isjj-based key supplied.
                If Col.Contains("Link1_zxgj") AndAlso Col("Link1_zxgj").ToString <> "" Then
                    cjbg = Col("Link1_zxgj")
                End If
                Dim reCol = ExpressValueUtility.GetRegexCol(cjbg)
                ' If the parsed value has neither LB nor zj, str stays empty and is counted under
                ' the empty key.
                If reCol.Contains("LB") Then str = reCol("LB")
                If reCol.Contains("zj") Then str = str & reCol("zj")
            End If
            ' Equal texts are counted together. For example, captions A, A, B give entries A→2 and
            ' B→1, which become "2A+1B".
            If cjInfoDic.ContainsKey(str) = False Then
                cjInfoDic.Add(str, 1)
            Else
                cjInfoDic(str) += 1
            End If
        Next
        CjValue = ""
        HoopValue = ""
        For Each item In cjInfoDic
            CjValue &= item.Value.ToString & item.Key & "+"
        Next
        CjValue = CjValue.TrimEnd("+"c)
        ' When JMBJ is "否" or empty and gj exists, the per-hoop details are ignored.
        If Col.Contains("JMBJ") AndAlso Col.Contains("gj") AndAlso (Col("JMBJ").ToString = "否" OrElse Col("JMBJ").ToString = "") Then
            HoopValue = Col("gj")
        Else
            Dim hoopInfoHs As New HashSet(Of String)
            For Each item In hoopDic
                For Each hp In item.Value
                    ' The HashSet drops repeated info, keeping the first occurrence and its
                    ' position.
                    If hoopInfoHs.Contains(hp.info) = False Then
                        HoopValue &= hp.info & "+"
                        hoopInfoHs.Add(hp.info)
                    End If
                Next
            Next
            HoopValue = HoopValue.TrimEnd("+"c)
        End If

    End Sub

End Class
