' Two instance classes extend their base parameter setup: each override runs the base version,
' then registers extra parameter-name entries on the shared BoundingsParams, all marked
' EPropertyParamType.AllProperty.
Imports Autodesk.Revit.DB
Namespace DB
    Public Class CInstanceDiaphragmWall : Inherits CInstanceWall
        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            ' The base call runs first, so the inherited wall entries stay in place and these
            ' additions follow them.
            MyBase.InitBoundingsParams(bouds)
            bouds.Add({"起点附着墙", "终点附着墙", "顶部附着墙"}, "墙连接", EPropertyParamType.AllProperty)
            bouds.Add({"槽段类型", "Ⅰ-起始槽段倾斜度", "Ⅱ-末尾槽段倾斜度", "宽度1", "宽度2"}, "钢筋分布", EPropertyParamType.AllProperty)

        End Sub
    End Class

    Public Class CInstanceQTJJ : Inherits CInstance

        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            MyBase.InitBoundingsParams(bouds)
            bouds.Add("前H2", "后H3", EPropertyParamType.AllProperty)
            bouds.Add("H1", "H2", EPropertyParamType.AllProperty)
            bouds.Add({"土方浇筑面1", "土方浇筑面2", "土方浇筑面3", "土方浇筑面4"}, "钢筋布置面", EPropertyParamType.AllProperty)
            bouds.Add("模板标高", "钢筋分布", EPropertyParamType.AllProperty)

        End Sub
    End Class
End Namespace
