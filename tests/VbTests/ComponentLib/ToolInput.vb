Imports System.Reflection
Imports CadLib
Imports ComponentLib

Namespace ComponentLibTests

    ''' <summary>The drawing's input as the program's tools and windows receive it.</summary>
    Friend Module ToolInput
        ''' <summary>
        ''' A left click on drawing cad with the real points the engine traced for it (CadCore.TraceReal), reaching
        ''' every listener of the drawing's click as the click does: the library's current tool (through
        ''' ReckonFormClass) and the windows that listen to the drawing (the CAD import window).
        ''' </summary>
        Public Sub Click(cad As CadCore, ParamArray trace As PointDouble())
            cad.TraceReal = trace
            Raise(cad, "ComponentLeftClickEvent")
        End Sub

        Public Sub Click(reckon As ReckonFormClass, ParamArray trace As PointDouble())
            Click(reckon.CadObj, trace)
        End Sub

        Public Sub RightClick(cad As CadCore)
            Raise(cad, "ComponentRightClickEvent")
        End Sub

        Private Sub Raise(cad As CadCore, listenersField As String)
            Dim listeners = CType(GetType(CadCore).GetField(listenersField, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(cad), [Delegate])
            If listeners IsNot Nothing Then listeners.DynamicInvoke(0, 0, False)
        End Sub

        ''' <summary>Objects of the drawing selected as the engine selects them (by layer and fid).</summary>
        Public Sub SelectObjects(cad As CadCore, fno As Integer, ParamArray fids As Integer())
            For Each fid As Integer In fids
                cad.AppendSelected(fno, fid, False)
            Next
        End Sub

    End Module
End Namespace
