' Written for the build from its callers (the commands' unqualified IsFromOpen, PublishModule.Val in the drawing and
' stair handlers): the progress step of the running drawing job, and the check that keeps a modeless window from
' opening twice. IsFromOpen does what PlanDrawPublicClass.IsFromOpen does (the part's own copy, which some commands
' call qualified); while PlanDrawPublicClass waits on the rebar engine, the unqualified callers reach this one. When
' it comes in, this IsFromOpen gives way to a project import of PlaneDrawLib.PlanDrawPublicClass.
' PublishModule.Pro (the job's progress bar) is not here yet: its callers are all left out, and a module member named
' Pro would take over the loop variables named pro in ApplyToView and ExternalFloortile.
Module PublishModule
    ''' <summary>the progress step of one item of the running job, in percent</summary>
    Public Val As Double = 100

    ''' <summary>
    ''' True when a window of the same name as ofrm is open already; that window is put on top. ofrm itself is not
    ''' shown here.
    ''' </summary>
    Public Function IsFromOpen(ByVal ofrm As Form) As Boolean
        For Each f As Form In Application.OpenForms
            If f.Name = ofrm.Name Then
                f.TopMost = True
                Return True
            End If
        Next
        Return False
    End Function
End Module
