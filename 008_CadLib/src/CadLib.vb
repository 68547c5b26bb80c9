''' <summary>
''' Values count up from 0: SelectedTool is 0, ArcTool is 9.
''' </summary>
Public Enum ToolInfo
  SelectedTool
  PanTool
  LineTool
  PLineTool
  PointTool
  CustomTool
  TextTool
  RectTool
  EllipseTool
  ArcTool
End Enum

Public Enum TipType
  NoneTip
  LabelTip
  InputTip
  NextPosTip
  CurPosTip
End Enum

''' <summary>
''' DefCursor is 0, so an unset CursorType holds it.
''' </summary>
Public Enum CursorType
	DefCursor
	CrossCursor
	RectCursor
  RotateCursor
End Enum
