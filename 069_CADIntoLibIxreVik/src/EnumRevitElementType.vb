''' <summary>
''' The codes that the isolated foundation conversion form (DLJForm) hands the Revit event handler
''' (m_RevitHandler.EventRaise), which passes them on to the form's ChangeModel; the tree lacked the enum, written from
''' that form. Any code but UnDoRedo and ReTable goes on to PublicMethod.LayerVisibleAndTagCreate, where 2 shows the
''' drawing as 只显示已提取图层 asks, so DLJ is 2; the other two take the next numbers, as the column form (PoleForm) numbers
''' the same three events.
''' </summary>
Public Enum EnumRevitElementType
    DLJ = 2 'the form (re)loaded or 只显示已提取图层 changed: the drawing or the chosen layers shown
    UnDoRedo = 3 'the form closes: its settings saved in the document
    ReTable = 4 '识别基础表: the foundation table window opened
End Enum
