''' <summary>
''' Each member is numbered explicitly, so reordering the list leaves stored or compared numbers
''' unchanged.
''' </summary>
Public Enum RebarDrawType
    '先选择类型，再选择钢筋边线，然后两点绘制钢筋
    TwoPt = 0
    '先选择类型，再选择钢筋边线，然后三点绘制弧形钢筋
    ThreePt = 1
    '拾取楼板布置楼板钢筋
    PickFloor = 2
    '拾取梁布置钢筋
    PickBeam = 3
    '拾取楼板洞口布置
    PickFloorEdge = 4
    'x方向拾取点计算布置方式
    PickPoint_X = 5
    '以y方向拾取点计算布置方式
    PickPoint_Y = 6
    'xy坐标计算布置方式
    PickPoint_XY = 7
    '防腐木放样
    PickFw = 8
    '平行布置
    Paralle = 9
End Enum
