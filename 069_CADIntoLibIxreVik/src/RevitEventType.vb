''' <summary>
''' The codes that the cable tray and pavement conversion forms (CableTrayChangeForm, PavementChangeFrm) hand the Revit event handler
''' (m_RevitHandler.EventRaise), which passes them on to the form's ChangeModel; the tree lacked the enum, its values
''' are the codes that ChangeModel tells apart: 2 converts in the boxes the user drags, 3 and 4 show the chosen layers,
''' 5 saves the settings.
''' </summary>
Public Enum RevitEventType
    PickBoxChange = 2 '框选转化
    CADChangeShow = 3 'the form (re)loaded: the chosen layers shown
    LayerVisibleAndTagCreate = 4 'the layer lists or 显示 changed: the chosen layers shown
    IModelChangeDelete = 5 'the form closes: its settings saved in the document
    ' the codes of the pavement conversion form (PavementChangeFrm.ChangeModel), named as it names them; SetSelect is
    ' also the code it hands PublicMethod.LayerVisibleAndTagCreate, where 2 shows the drawing as 显示 asks; 7-12 are chosen here
    SetSelect = 2 'the drawing or the chosen layers shown
    ModelChangeUpdateData = 7 'one picked slab takes the chosen type
    CalWaterHiddenData = 8 'the slabs in a window take the chosen type
    CalBuildingNumData = 9 'a new row of the type list
    ReadRoomData = 10 'a copy of the chosen row
    ReadStairWayData = 11 'the chosen row deleted
    CacheModelData = 12 'the form closes: its settings saved in the document
End Enum
