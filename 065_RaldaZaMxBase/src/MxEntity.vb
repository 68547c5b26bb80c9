' Wraps an MxDrawEntity with its owning MxCadDraw, as MxCadDraw.CreateMxEntity produces.
' CustomEntity, ObjectId and Refresh DirectCast to MxDrawCustomEntity, so they throw
' InvalidCastException on plain entities.
Imports AxMxDrawXLib
Imports MxDrawXLib
Public Class MxEntity
    Private mEnt As MxDrawEntity
    Protected mCadDraw As MxCadDraw
    Public Sub New()

    End Sub


    Public ReadOnly Property CustomEntity() As MxDrawCustomEntity
        Get
            Return DirectCast(mEnt, MxDrawCustomEntity)
        End Get
    End Property
    Public ReadOnly Property Entity() As MxDrawEntity
        Get
            Return mEnt
        End Get
    End Property


    Public Sub Refresh(mCadObj As AxMxDrawX)
        CustomEntity.AssertWriteEnabled()
        mCadObj.UpdateDisplay()
    End Sub
    Public Sub SetData(mxDraw As MxCadDraw, pCus As MxDrawEntity)
        mCadDraw = mxDraw
        mEnt = pCus
    End Sub
    ''' <summary>
    ''' This overload ignores mCadObj and leaves mCadDraw as it was.
    ''' </summary>
    Public Sub SetData(mCadObj As AxMxDrawX, pCus As MxDrawCustomEntity)
        mEnt = pCus
    End Sub

    Public ReadOnly Property ObjectId() As Long
        Get
            Return CustomEntity.ObjectID
        End Get
    End Property
End Class
