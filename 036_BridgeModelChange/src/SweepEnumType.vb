''' <summary>
''' Sweep modes BothSection and MuchSection, with implicit values 0 and 1.
''' </summary>
Public Enum SweepEnumType
    BothSection
    MuchSection
End Enum
