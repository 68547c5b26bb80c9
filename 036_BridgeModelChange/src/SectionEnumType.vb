''' <summary>
''' Marks a section as either the start or the end, implicitly 0 and 1.
''' </summary>
Public Enum SectionEnumType
    StartSection
    EndSection
End Enum
