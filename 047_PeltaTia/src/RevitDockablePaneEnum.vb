''' <summary>
''' Names two Revit dockable panes; 属性 is value zero and the default.
''' </summary>
Public Enum RevitDockablePaneEnum
    属性
    单构件查量

End Enum
