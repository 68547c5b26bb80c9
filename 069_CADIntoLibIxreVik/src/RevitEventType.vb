''' <summary>
''' The codes that the cable tray conversion form (CableTrayChangeForm) hands the Revit event handler
''' (m_RevitHandler.EventRaise), which passes them on to the form's ChangeModel; the tree lacked the enum, its values
''' are the codes that ChangeModel tells apart: 2 converts in the boxes the user drags, 3 and 4 show the chosen layers,
''' 5 saves the settings.
''' </summary>
Public Enum RevitEventType
    PickBoxChange = 2 '框选转化
    CADChangeShow = 3 'the form (re)loaded: the chosen layers shown
    LayerVisibleAndTagCreate = 4 'the layer lists or 显示 changed: the chosen layers shown
    IModelChangeDelete = 5 'the form closes: its settings saved in the document
End Enum
