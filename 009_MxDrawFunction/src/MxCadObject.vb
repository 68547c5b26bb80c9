Imports RaldaZa.MxBase
Imports MxDrawXLib

' MxCadObject (absent from the tree): the rebar tool's drawing window, which its commands (CxTool_Base_Command,
' Command.ExcuteSingleCmdBase) run on, written from those commands' calls. It holds only what the commands in the
' build call.
Public Class MxCadObject
    Inherits MxCadDraw

    ''' <summary>Moves the entity of the drawing by the step from spt to ept.</summary>
    Public Sub MoveLine(ByVal spt As MxDrawPoint, ByVal ept As MxDrawPoint, ByVal ent As MxDrawEntity)
        ent.Move(spt, ept)
        MxDraw.UpdateDisplay()
    End Sub
End Class
