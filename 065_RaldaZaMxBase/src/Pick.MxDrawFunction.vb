Imports MxDrawXLib

' PickPoint and PickObject (absent from the tree): the drawing window's picks that 009's commands make — a point, and an
' entity on given layers — written from those commands' calls. Each go asks the drawing window's control once
' (MxDrawUiPrPoint, MxDrawUiPrEntity) and tells how the request ended: mcOk with what was picked, or mcCancel when the
' user ended it (the window's IsEscOrMouseRight then tells whether by Esc or a right click).

''' <summary>Asks the user for a point of the drawing.</summary>
Public Class PickPoint
    Private ReadOnly mCadDraw As MxCadDraw
    Private mValue As MxDrawPoint

    Public Sub New(pCadDraw As MxCadDraw)
        mCadDraw = pCadDraw
    End Sub

    ''' <summary>Whether a value may be typed in the dynamic input while the point is asked for.</summary>
    Public Property ShowDynInput As Boolean

    ''' <summary>The point picked by the last go; Nothing when it was not ended with a point.</summary>
    Public ReadOnly Property Value As MxDrawPoint
        Get
            Return mValue
        End Get
    End Property

    Public Function go(message As String) As MCAD_McUiPrStatus
        MxCadSystemVar.SetBlnSysVar(mCadDraw.MxDraw, MxCadSystemVar.MxblnSysVarName.DYNINPUT, ShowDynInput)
        mCadDraw.MxDraw.MakeCurrentOcx()
        Dim getPt As New MxDrawUiPrPoint
        getPt.message = message
        Dim status As MCAD_McUiPrStatus = getPt.go()
        mValue = If(status = MCAD_McUiPrStatus.mcOk, getPt.value(), Nothing)
        Return status
    End Function

    ''' <summary>The value typed in the dynamic input.</summary>
    Public Function GetDynInputValue() As String
        Return mCadDraw.DynInput.InputValue
    End Function
End Class

''' <summary>Asks the user for an entity on the given layers.</summary>
Public Class PickObject
    Private ReadOnly mCadDraw As MxCadDraw
    Private mEntityArr As MxDrawEntity() = New MxDrawEntity() {}

    Public Sub New(pCadDraw As MxCadDraw)
        mCadDraw = pCadDraw
    End Sub

    ''' <summary>What the last go picked: the entity, or none when it lies on none of the layers or can't be picked.</summary>
    Public ReadOnly Property EntityArr As MxDrawEntity()
        Get
            Return mEntityArr
        End Get
    End Property

    ''' <summary>Asks for one entity; layerNames lists the layers it may lie on, split by commas (empty: any layer).</summary>
    Public Function go(layerNames As String) As MCAD_McUiPrStatus
        mCadDraw.MxDraw.MakeCurrentOcx()
        Dim getEnt As New MxDrawUiPrEntity
        Dim status As MCAD_McUiPrStatus = getEnt.go()
        mEntityArr = New MxDrawEntity() {}
        If status <> MCAD_McUiPrStatus.mcOk Then Return status
        Dim ent As MxDrawEntity = getEnt.Entity()
        If ent Is Nothing OrElse Not ent.Selectable Then Return status
        Dim layers As String() = If(layerNames, "").Split(","c).Where(Function(s) s <> "").ToArray()
        If layers.Length = 0 OrElse layers.Contains(ent.Layer) Then mEntityArr = New MxDrawEntity() {ent}
        Return status
    End Function
End Class

Partial Public Class DynInput
    ''' <summary>The value typed in the dynamic input box.</summary>
    Public ReadOnly Property InputValue As String
        Get
            Return mInput.ValueBox.Text
        End Get
    End Property
End Class
