' Lets the user repeatedly pick entities on a comma-separated list of layers and deletes each
' picked batch, then refreshes the drawing. CommandRunning loops on PickObject.go; each non-empty
' pick opens a new step with CadObj.NewStep and hands the entities to DeleteFilterEntity.
' DeleteFilterEntity notes whether any deleted 箍筋图层 entity had Lx "GJ" or "LJ", deletes every
' entity and calls RefreshGJ. It then either sets those keys to "null" in the beam edit
' information and passes it to CheckEditCell, when a BeamGrid exists, or calls DrawGJCJ.
Imports RaldaZa.MxBase
Imports RebarFunc
Imports CadLib.RebarLayer
Imports RaldaZa

Public Class Delete_Rebar_Command : Inherits Command.ExcuteSingleCmdBase
    ''' <summary>
    ''' The default layer filter passed to PickObject.go; the second constructor replaces it.
    ''' </summary>
    Dim deleteType As String = "纵筋图层,箍筋图层,平行钢筋,辅助线"
    Public Sub New()

    End Sub
    Public Sub New(deleteType As String)
        MyBase.New()
        Me.deleteType = deleteType
    End Sub
    Public Overrides Function GetName() As String
        Return "Delete_Rebar_Command"
    End Function
    Protected Overrides Sub CommandRunning(id As Short, ParamArray inObjs() As Object)
        MyBase.StartDynDraw(inObjs)
        CadObj.DynInput.SetTipValue("请选择需要删除的钢筋；按Esc退出")
        While True
            Dim ptobjBase As PickObject = New PickObject(CadObj)

            While True
                Dim stue = ptobjBase.go(deleteType)
                ' The only way out of both loops is this Return, taken when BoolExitCommand
                ' accepts the pick status.
                If (MyBase.BoolExitCommand(stue, inObjs)) Then Return

                If stue = MxDrawXLib.MCAD_McUiPrStatus.mcOk Then
                    Dim arr = ptobjBase.EntityArr

                    ' An empty pick is skipped before NewStep, so no step is opened for it.
                    If arr Is Nothing OrElse arr.Length = 0 Then Continue While
                    CadObj.NewStep()
                    DeleteFilterEntity(arr)
                End If
            End While
        End While
    End Sub

    Friend Overridable Sub DeleteFilterEntity(filterArr() As MxDrawXLib.MxDrawEntity)
        Dim drawBeam As Boolean = False
        Dim editBeamInformation As Dictionary(Of String, String) = Nothing
        Dim haveGJ = False
        Dim haveLJ = False
        ' Read the edit information before deleting anything, because BeamGrid decides which
        ' refresh path runs after the loop.
        If CadObj.BeamGrid IsNot Nothing Then
            editBeamInformation = CadObj.GetEditBeamInformation
            drawBeam = True
        End If


        For Each ent In filterArr
            Dim moe = CType(ent, MxDrawXLib.MxDrawEntity)

            Select Case moe.Layer

                Case "箍筋图层"
                    ' The cast expects every entity on this layer to be a custom entity; each flag
                    ' only moves from False to True.
                    Dim gj = CType(moe, MxDrawXLib.MxDrawCustomEntity).GetString("Lx")

                    If gj = "GJ" AndAlso haveGJ = False Then
                        haveGJ = True
                    ElseIf gj = "LJ" AndAlso haveLJ = False Then
                        haveLJ = True
                    End If

            End Select

            CadObj.DeleteEntity(moe)

        Next

        CadObj.RefreshGJ()

        If drawBeam Then
            If haveGJ Then
                ' For example, deleting one "GJ" entity and no "LJ" entity sets only the "GJ" key
                ' to "null".
                editBeamInformation("GJ") = "null"
            End If

            If haveLJ Then
                editBeamInformation("LJ") = "null"
            End If

            CadObj.CheckEditCell(editBeamInformation)
        Else
            CadObj.DrawGJCJ()
        End If

    End Sub


End Class
