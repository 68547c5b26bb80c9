' Written for the build from its callers (PublishModule.Val in the drawing and stair handlers): the progress step of
' the running drawing job. The commands' unqualified IsFromOpen is PlanDrawPublicClass.IsFromOpen (a project import).
' PublishModule.Pro (the job's progress bar) is not here yet: its callers are all left out, and a module member named
' Pro would take over the loop variables named pro in ApplyToView and ExternalFloortile.
Module PublishModule
    ''' <summary>the progress step of one item of the running job, in percent</summary>
    Public Val As Double = 100
End Module
