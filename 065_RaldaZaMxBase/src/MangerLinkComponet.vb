Imports AxMxDrawXLib

' MangerLinkComponet, CxLinkComponent and LineType (absent from the tree): the drawing window's switches — grid,
' polar tracking, orthogonal mode and object snap — kept on its control, as MxCadDraw's Show* properties call them.
Public Class MangerLinkComponet
    Private ReadOnly mMxDraw As AxMxDrawX

    Public Sub New(mxDraw As AxMxDrawX)
        mMxDraw = mxDraw
    End Sub

    Public Property ShowGridMode As Boolean
        Get
            Return mMxDraw.GridMode
        End Get
        Set(value As Boolean)
            MxCustomMethod.SetGridMode(mMxDraw, value)
        End Set
    End Property

    Public Property ShowPoloarTracee As Boolean
        Get
            Return MxCadSystemVar.GetBlnSysVar(mMxDraw, MxCadSystemVar.MxblnSysVarName.POLARMODE)
        End Get
        Set(value As Boolean)
            MxCadSystemVar.SetBlnSysVar(mMxDraw, MxCadSystemVar.MxblnSysVarName.POLARMODE, value)
        End Set
    End Property

    Public Property ShowORTHOMODE As Boolean
        Get
            Return MxCadSystemVar.GetBlnSysVar(mMxDraw, MxCadSystemVar.MxblnSysVarName.ORTHOMODE)
        End Get
        Set(value As Boolean)
            MxCadSystemVar.SetBlnSysVar(mMxDraw, MxCadSystemVar.MxblnSysVarName.ORTHOMODE, value)
        End Set
    End Property

    Public Property ShowOSMODE As Boolean
        Get
            Return MxCadSystemVar.GetBlnSysVar(mMxDraw, MxCadSystemVar.MxblnSysVarName.OSMODE)
        End Get
        Set(value As Boolean)
            MxCadSystemVar.SetBlnSysVar(mMxDraw, MxCadSystemVar.MxblnSysVarName.OSMODE, value)
        End Set
    End Property
End Class

''' <summary>A control linked to the drawing window's picks (MxCadDraw.PickObjControls); nothing reads its members.</summary>
Public Class CxLinkComponent
End Class

''' <summary>The line types the drawing window gives entities (the member's name is the line type's name).</summary>
Public Enum LineType
    CONTINUOUS
    DASHED
    CENTER
End Enum
