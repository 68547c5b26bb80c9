''' <summary>
''' Girder events as consecutive integers from AddDJImg = 0 to Closed = 23, so inserting a member
''' renumbers every later one.
''' </summary>
Public Enum EnumGirderEvent
    AddDJImg = 0
    Addzz
    FmAddzz
    Addzz1
    Addlkcz
    SelectEle
    Find
    Delete
    Add
    UpdataJzData
    UpdatePFSR
    PFSRShow
    OneRebar
    BeamAndMerge
    BeamAndBreak
    Beam
    GirderBearing
    DelGirderBearing
    VisibleGirderBearing
    SelectGirderZZ
    CopyGirderKsData
    GirderDD
    ClassMap
    Closed
End Enum
