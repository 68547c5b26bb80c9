' BarSettingOptions: the pages of the rebar settings window (BarSettingOptionForm), which the form switches between
' and the tree lacks; written from the form. None is the state before any page is loaded.

''' <summary>
''' 钢筋设置页: the page BarSettingOptionForm shows. The first tab's radio buttons pick StellProportion … BeamSupportSet;
''' tabs 2 to 5 show AnchorSetting, LapJointSetting, UserCalcSet and UserNodeSet.
''' </summary>
Public Enum BarSettingOptions
    None = 0
    StellProportion
    BarType
    BHCSetting
    CutLengths
    HookSet
    CalcPrecision
    BendSet
    BeamSupportSet
    AnchorSetting
    LapJointSetting
    UserCalcSet
    UserNodeSet
End Enum
