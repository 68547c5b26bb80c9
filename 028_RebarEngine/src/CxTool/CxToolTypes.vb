' The rebar tool's records (RebarEngine.CxTool), written from their callers (028 CxToolDBClass, DbToolRebar, and
' in 009, 027): the views a member's bars are drawn in, and the bars, point bars, stirrups and extra properties
' that the tables CxTool_PX, CxTool_Steel_Propterty, CxTool_cjinfo, CxTool_gjinfo and CxTool_xdata hold.
Imports CadLib

Namespace CxTool

    ''' <summary>A view of a member (a row of CxTool_PX) and the bars set in it.</summary>
    Public Class CxView
        Public Id As Integer
        Public Name As String
        Public ListRebar As New List(Of CxToolRebar)
        Public Sub InitListRebar(ByVal rebars As List(Of CxToolRebar))
            ListRebar = rebars
        End Sub
    End Class

    ''' <summary>剖面图: a section cut along the line from Pt1 to Pt2.</summary>
    Public Class CutView
        Inherits CxView
        Public Pt1 As PointDouble
        Public Pt2 As PointDouble
    End Class

    ''' <summary>平面图: a plan between two levels.</summary>
    Public Class PlaneView
        Inherits CxView
        Public TopLevel As Double
        Public BottonLevel As Double
    End Class

    ''' <summary>辅助视图: an assisting view along the line from Pt1 to Pt2.</summary>
    Public Class AssistView
        Inherits CxView
        Public Pt1 As PointDouble
        Public Pt2 As PointDouble
    End Class

    ''' <summary>A bar set in a view (a row of CxTool_Steel_Propterty; pid is the view's id).</summary>
    Public Class CxToolRebar
        Public pid As Integer
        Public Id As Integer
        Public Name As String
        Public gjxx As String
        Public gjlx As String
        Public bzfs As String
        Public qbjl As String
        Public djfs As String
        Public jsjd As String
        Public sHook As String
        Public eHook As String
        Public ColorID As String
        Public ShowGraphy As String
        Public RangeView As String
        Public qdyscd As String
        Public zdyscd As String
        Public qdysfx As String
        Public zdysfx As String
        Public qdwzcd As String
        Public zdwzcd As String
        Public qdwzfx As String
        Public zdwzfx As String

        ''' <summary>The bar of a row of CxTool_Steel_Propterty; a null text column reads as "".</summary>
        Public Shared Function CreateByDb(ByVal dr As DataRow) As CxToolRebar
            Dim r As New CxToolRebar
            r.pid = CInt(dr("pid"))
            r.Id = CInt(dr("id"))
            r.Name = dr("gjmc").ToString
            r.gjxx = dr("gjxx").ToString
            r.gjlx = dr("gjlx").ToString
            r.bzfs = dr("bzfs").ToString
            r.qbjl = dr("qbjl").ToString
            r.djfs = dr("djfs").ToString
            r.jsjd = dr("jsjd").ToString
            r.sHook = dr("shook").ToString
            r.eHook = dr("ehook").ToString
            r.ColorID = dr("colorID").ToString
            r.ShowGraphy = dr("showGraphy").ToString
            r.RangeView = dr("rangeView").ToString
            r.qdyscd = dr("qdyscd").ToString
            r.zdyscd = dr("zdyscd").ToString
            r.qdysfx = dr("qdysfx").ToString
            r.zdysfx = dr("zdysfx").ToString
            r.qdwzcd = dr("qdwzcd").ToString
            r.zdwzcd = dr("zdwzcd").ToString
            r.qdwzfx = dr("qdwzfx").ToString
            r.zdwzfx = dr("zdwzfx").ToString
            Return r
        End Function
    End Class

    ''' <summary>Where a point bar sits: on line linexh at fraction dfb, across to line linexh1 at dfb1.</summary>
    Public Class CjCaption
        Public linexh As String
        Public dfb As Double
        Public isjj As Integer
        Public linexh1 As String
        Public dfb1 As Double
        Public ratio As Double
        Public isShow As Integer
        ''' <summary>The bar's notation, where the row keeps one (gj_ins_gjzs_cjinfo.Info: a column section's bar).</summary>
        Public info As String = ""
    End Class

    ''' <summary>A point bar (a row of CxTool_cjinfo): Pid the bar's id, PxId the view's, R its radius.</summary>
    Public Class CxToolPointRebar
        Public id As Integer
        Public Pid As Integer
        Public PxId As Integer
        Public R As Integer
        Public cjCaption As New CjCaption
    End Class

    ''' <summary>A stirrup (a row of CxTool_gjinfo) round the point bars cjxh, from BeginXh to EndXh.</summary>
    Public Class CxToolHoopRebar
        Public id As Integer
        Public Pid As Integer
        Public PxId As Integer
        Public cjxh As String
        Public BeginXh As String
        Public EndXh As String
    End Class

    ''' <summary>An extra property of an object (a row of CxTool_xdata).</summary>
    Public Class CxToolXdataProperty
        Public ReadOnly Property Id As Integer
        Public ReadOnly Property CategoryId As Integer
        Public ReadOnly Property ObjectId As Integer
        Public ReadOnly Property Name As String
        Public Property Value As String
        Public Property Remark As String
        Public Sub New(ByVal id As Integer, ByVal categoryId As Integer, ByVal objectId As Integer, ByVal name As String, ByVal value As String, ByVal remark As String)
            _Id = id
            _CategoryId = categoryId
            _ObjectId = objectId
            _Name = name
            Me.Value = value
            Me.Remark = remark
        End Sub
        ''' <summary>The id the database gave the property when it was added.</summary>
        Public Sub SetDbId(ByVal id As Integer)
            _Id = id
        End Sub
    End Class
End Namespace
