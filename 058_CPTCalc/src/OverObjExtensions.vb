''' <summary>
''' Turns level area and level line graphics into CptLib.OverObjClass records holding the graphic,
''' the Revit element id and the up and down heights.
''' </summary>
Public Module OverObjExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToOverObjClass(lg As LevelAreaGraphy) As CptLib.OverObjClass
        ' CInt rounds each height to the nearest whole number, with halves going to even, so 2.5
        ' becomes 2 and 3.5 becomes 4.
        Return New CptLib.OverObjClass With {.obj = lg.areaGraphy, .id = lg.elem.Id.IntegerValue, .upHeight = CInt(lg.upheight), .downHeight = CInt(lg.downheight)}
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function LineToOverObjClass(lg As LevelLineGraphy) As CptLib.OverObjClass
        Return New CptLib.OverObjClass With {.obj = lg.lineGraphy, .id = lg.elem.Id.IntegerValue, .upHeight = CInt(lg.upheight), .downHeight = CInt(lg.downheight)}
    End Function

End Module
