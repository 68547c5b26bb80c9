' Written for the build from its callers (PlanDrawPublicClass.GetPoleInfoData / GetWallInfoData /
' GetGriderInfoData / GetFloorInfoData, CreateTable): the rebar texts of one column, wall or link-beam type on a floor,
' and the run of floors (FloorList) whose texts are the same.
Imports Autodesk.Revit.DB

Public Class PoleInfoClass
    ''' <summary>箍筋 (columns), 梁箍筋 (beams)</summary>
    Public Gj As String = ""
    ''' <summary>角筋</summary>
    Public jjValue As String = ""
    ''' <summary>b 边中部筋</summary>
    Public bbValue As String = ""
    ''' <summary>h 边中部筋</summary>
    Public hbValue As String = ""
    ''' <summary>全部纵筋</summary>
    Public allValue As String = ""
    ''' <summary>水平分布筋 (walls)</summary>
    Public SpValue As String = ""
    ''' <summary>垂直分布筋 (walls)</summary>
    Public CzValue As String = ""
    ''' <summary>拉筋 (walls and beams)</summary>
    Public Ljj As String = ""
    ''' <summary>上部通长筋 (beams)</summary>
    Public Sbtcj As String = ""
    ''' <summary>下部通长筋 (beams)</summary>
    Public Xbtcj As String = ""
    ''' <summary>腰筋 (beams)</summary>
    Public Yj As String = ""
    ''' <summary>核心区箍筋 (columns)</summary>
    Public HxqGjValue As String = ""
    ''' <summary>箍筋类型 (肢数)</summary>
    Public gjTypeValue As String = ""
    ''' <summary>the type the texts belong to</summary>
    Public hostIdEle As ElementId
    ''' <summary>the floors, bottom to top, that share these texts</summary>
    Public FloorList As New List(Of ElementId)

    Public Sub New()
    End Sub

    Public Sub New(gj As String, jjValue As String, bbValue As String, hbValue As String, allValue As String, spValue As String, czValue As String, ljj As String, sbtcj As String, xbtcj As String, yj As String, hxqGjValue As String, gjTypeValue As String)
        Me.Gj = gj
        Me.jjValue = jjValue
        Me.bbValue = bbValue
        Me.hbValue = hbValue
        Me.allValue = allValue
        Me.SpValue = spValue
        Me.CzValue = czValue
        Me.Ljj = ljj
        Me.Sbtcj = sbtcj
        Me.Xbtcj = xbtcj
        Me.Yj = yj
        Me.HxqGjValue = hxqGjValue
        Me.gjTypeValue = gjTypeValue
    End Sub
End Class
