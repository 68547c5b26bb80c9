' Sends a union-block feature to Cad3D as an IfcJKKW element. Its bottom Z comes from the
' feature's properties, and its height H reaches up to a project-wide level read from prj_project.
Imports CadLib
Imports Func

Public Class JkkwClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 822

    Private dheight As Double = 0
    Private upheight As Double = 0

    Private pt0 As PointDouble = New PointDouble
    Private pt1 As PointDouble = New PointDouble

    Public Sub New()
    End Sub

    Public Overrides Sub CPTView(fno As Integer, fid As Integer)
        MyBase.CPTView(fno, fid)
        '设置符号图层
        If SetCptColor(fno, fid) = False Then
            AddData(fno, fid)
        End If
    End Sub
    Private Sub AddData(fno As Integer, fid As Integer)
        Dim rec As New GraphyRec
        Dim obj = CadObj.GetObjValue(fno, fid, rec)
        If obj Is Nothing Then Return
        Dim DheType As Integer = 0

        Dim propertyparam = MemoryProperDataClass.GetLay_cpt_property(CadObj, fno, fid)

        ' Bottom elevation is an instance property when IsProper is 1, 0 when DownHeight is not
        ' numeric, and otherwise DownHeight itself; DheType is an Integer, so fractional values
        ' are rounded.
        If propertyparam.IsProper = 1 Then
            DheType = MemoryProperDataClass.GetInsProperParam(rec.type, "底绝对标高(mm)") '获取底绝对标高
        ElseIf IsNumeric(propertyparam.DownHeight) = False Then
            DheType = 0
        Else
            DheType = propertyparam.DownHeight
        End If
        Dim strBase As String
        Dim str1, str2, str3 As String
        Dim un = DirectCast(obj, UnionBlock)
        If (un.data.Count = 0) Then
            Return
        End If
        str3 = GetunionData(un)
        GetUpHigth(Me.upheight)
        strBase = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & obj.PenCode & ";"

        ' Math.Abs keeps H positive even when the bottom lies above the project level; with
        ' upheight 2500 and DheType 1000, H carries 1500 / div.
        str1 = "H=" & Math.Abs(upheight - DheType) / div & ";"
        str2 = "Z=" & (DheType) / div & ";"
        Cad3D.AddBuildingElement(strBase & "T=IfcJKKW;" & str1 & str2 & str3)


    End Sub
    ''' <summary>
    ''' The project value is multiplied by 1000. When the query fails or the table is empty this
    ''' returns early, and because AddData passes the field, the previous value (0 at the start)
    ''' stays.
    ''' </summary>
    Private Sub GetUpHigth(ByRef upheight As Double)
        Dim str As String = "select swsj_height from prj_project"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(str, ds, "查询工程信息出错") Then
            Return
        End If
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Return
            upheight = ds.Tables(0).Rows(0).Item(0) * 1000
        End If

    End Sub
End Class
