' Moved here from 015_GarsaFen's DataStruct.vb with ViewRangeForm: the view-range form and its handler (both here) use it.
Namespace NewUserControlProjectLorleRel
'设置视图范围的事件 抽数隐藏元件的时候
Public Enum EnumViewRangeEvent
    AddP = 0
    Opening
    BeamFloor
    Room
    ReSetting
End Enum
End Namespace
