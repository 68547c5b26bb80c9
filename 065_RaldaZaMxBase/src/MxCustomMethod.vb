Imports AxMxDrawXLib
Imports MxDrawXLib

' MxCustomMethod, MxExitState and MxCadSystemVar (absent from the tree): the drawing window's calls on its control — the
' previous input point, how the last command ended, the grid, the undo marks and the on/off system variables — written
' from MxCadDraw's and 009's calls.

''' <summary>How the last command ended.</summary>
Public Enum MxExitState
    None = 0
    Esc = 1
    MouseRight = 2
End Enum

Public Class MxCustomMethod
    Public Shared Sub SetPreviousInputPoint(mxDraw As AxMxDrawX, pt As MxDrawPoint)
        mxDraw.SetPreviousInputPoint(pt)
    End Sub

    Public Shared Sub ClearPreviousInputPoint(mxDraw As AxMxDrawX)
        mxDraw.ClearPreviousInputPoint()
    End Sub

    ''' <summary>Esc, a right click, or None when the user did not end the last command.</summary>
    Public Shared Function GetExitCommandState(mxDraw As AxMxDrawX) As MxExitState
        Return CType(CInt(mxDraw.ExitState), MxExitState)
    End Function

    Public Shared Sub SetGridMode(mxDraw As AxMxDrawX, isShow As Boolean)
        mxDraw.GridMode = isShow
        mxDraw.UpdateDisplay()
    End Sub

    ''' <summary>Keeps the drawing as it is now as the state that the next undo goes back to.</summary>
    Public Shared Sub UndoMark(mxDraw As AxMxDrawX)
        mxDraw.UndoMark()
    End Sub

    Public Shared Function CanUndo(mxDraw As AxMxDrawX) As Boolean
        Return mxDraw.CanUndo()
    End Function

    Public Shared Function CanRedo(mxDraw As AxMxDrawX) As Boolean
        Return mxDraw.CanRedo()
    End Function
End Class

Public Class MxCadSystemVar
    ''' <summary>The on/off system variables of the drawing control.</summary>
    Public Enum MxblnSysVarName
        DYNINPUT
        ORTHOMODE
        POLARMODE
        OSMODE
    End Enum

    Public Shared Sub SetBlnSysVar(mxDraw As AxMxDrawX, name As MxblnSysVarName, value As Boolean)
        mxDraw.SetBoolSysVar(name.ToString(), value)
    End Sub

    Public Shared Function GetBlnSysVar(mxDraw As AxMxDrawX, name As MxblnSysVarName) As Boolean
        Return mxDraw.GetBoolSysVar(name.ToString())
    End Function
End Class
