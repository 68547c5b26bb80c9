' Written from their callers: names the files of this library use and the first commit does not declare.

''' <summary>
''' The shape numbers (pub_cpt_item.graphytype) of the bay windows, as DoorClass draws them: 46 and 47 the straight
''' bay window and balcony, 58/59 the L-shaped, 60 to 63 the curved ones (SetMCDClass picks the outline by these
''' names, DoorClass and MidLayMCDClass by the numbers).
''' </summary>
Public Enum GraphType
    飘阳台 = 46
    封闭飘窗 = 47
    L状飘窗 = 58
    L状飘窗逆 = 59
    弧形飘窗 = 60
    弧形飘窗凸 = 61
    弧形飘窗逆 = 62
    弧形飘窗凸逆 = 63
End Enum

''' <summary>The columns of the component list in UserCtlProper.gridComponent.</summary>
Public Enum GridColumn
    ID = 0
    PID = 1
    Name = 2
    Descript = 3
    GraphyType = 4
End Enum

''' <summary>
''' Names some tools give the drawing's tool, tip and cursor kinds without the enumeration (DJCTEddyClass,
''' DJCTOffClass, DeFinedAreaClass): the members of CadLib's ToolInfo, TipType and CursorType that they stand for.
''' </summary>
Public Module CadKindNames
    Public Const ToolInfo_Point As ToolInfo = ToolInfo.Point
    Public Const ToolInfo_Polygon As ToolInfo = ToolInfo.PLineTool
    Public Const CAD_TOOL_POINT As ToolInfo = ToolInfo.TOOL_POINT
    Public Const CAD_TOOL_POINT_MOUSE As ToolInfo = ToolInfo.TOOL_POINT
    Public Const CAD_TOOL_EDIT_COGO As ToolInfo = ToolInfo.Input
    Public Const TIP_TYPE_OPER As TipType = TipType.Info
    Public Const TIP_TYPE_INPUT As TipType = TipType.TIP_INPUT
    Public Const TIP_TYPE_NONE As TipType = TipType.TIP_NONE
    Public Const TIP_TYPE_SELECT As TipType = TipType.SELECT
    Public Const TipType_None As TipType = TipType.None
    Public Const TipType_Normal As TipType = TipType.Normal
    Public Const TipType_Enter As TipType = TipType.Enter
    Public Const CursorType_Rect As CursorType = CursorType.Rect
    Public Const CUR_TYPEWAIT As CursorType = CursorType.Default
    Public Const CUR_TYPENORMAL As CursorType = CursorType.Normal
    ''' <summary>The Enter key's code, as KeyPress receives it.</summary>
    Public Const VK_RETURN As Integer = 13
End Module

''' <summary>Key codes as the tools' KeyPress receives them.</summary>
Public Enum VirtualKey
    ESC = 27
End Enum

''' <summary>The redraw kinds some tools give CadCore.Repaint: a full redraw (1).</summary>
Public Class Canvas
    Public Const ReImage As Integer = 1
End Class

Public Class CADCanvas
    Public Enum RedrawType
        rdtRefresh = 1
    End Enum
End Class

''' <summary>
''' The fixed-section beam shapes (pub_cpt_item.graphytype 16 to 20) whose first size is the width, as
''' GraphySizeClass.GetGirderWidth and FuncGraphyClass tell them apart (CPTMoveByAxes.GetGirderWidth reads the width
''' of these shapes only).
''' </summary>
Public Enum CommonModelType
    StruStruGirder = 16
    StruHoleGirder = 17
    ArchitectureCPTIntWidth = 18
    ArchitectureCPT = 19
    ArchitectureCPTRoleVertical = 20
End Enum
