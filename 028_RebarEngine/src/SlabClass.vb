' Slab entities: PlankClass and RaftClass add nothing to SlabClass. SlabClass caches the board's
' hole outlines and thickness, pairs holes with intersecting supports, and offsets a board face
' along its reversed normal by cover plus half a bar diameter.
Imports CadLib
Imports RebarEngine.Calculate
Imports CXSolidClass

Public Class PlankClass
    Inherits SlabClass

End Class

Public Class RaftClass
    Inherits SlabClass

End Class

Public Class SlabClass
    Inherits EntityClass


    Public Overrides Property HoleGraphs As GraphicsBlock()
        Get
            ' Computed once from this entity's board. Assigning Nothing makes the next read
            ' recompute it.
            If _holeGraphs Is Nothing Then
                Dim bs As New List(Of Calculate.CalBase) From {EntityData}
                GetMultiBoardHoleObj(bs, _holeGraphs)
            End If
            Return _holeGraphs
        End Get
        Set(ByVal value As GraphicsBlock())
            _holeGraphs = value
        End Set
    End Property

    Private _holeGraphs As GraphicsBlock()

    Private _boardThickness As Integer

    Friend ReadOnly Property BoardThickness As Integer
        Get
            ' Zero means the height has not been read yet, so a board whose height is 0 is queried
            ' on every access.
            If _boardThickness = 0 Then
                _boardThickness = DirectCast(EntityData, Calculate.CalBoard).GetHeight
            End If
            Return _boardThickness
        End Get
    End Property

    Protected Overrides Function HoleTransform() As List(Of nullRegionAndSupport)
        ' Supports intersecting this single board are converted to SupportInformation and paired
        ' with its hole outlines.
        Dim bs As New List(Of Calculate.CalBase) From {EntityData}
        Dim supportCol As List(Of Calculate.CalBase) = BoardIntersection.GetIntersectSupports(bs)
        Dim sis As List(Of SupportInformation) = Nothing
        BoardNetObj.storeSupportInformation(supportCol, sis)
        Dim netObjAndSis As List(Of nullRegionAndSupport) = Nothing
        GetNullRegionAndSupportInformation(HoleGraphs, sis, bs, netObjAndSis)
        Return netObjAndSis
    End Function

    Friend Overrides Function GetDeductBhcCxOutLine(ByVal position As enumPosition, Optional ByVal boardData As Calculate.CalBase = Nothing) As CxFace
        Dim hdfd As CxFace = Nothing
        Dim bhcDistance As Double
        If boardData Is Nothing Then
            boardData = EntityData
        End If
        ' Raft: top and bottom each use their own cover plus half of TempZJ, and any other
        ' position moves the upper face by half of this entity's thickness. Plank: the upper face
        ' is used for top and the lower face otherwise, offset by Bhc plus half TempZJ. Example:
        ' 15 + 10/2 = 20.
        If isRaft Then
            If position = enumPosition.top Then
                hdfd = boardData.UpFace
                bhcDistance = CInt(boardData.GetBhc(CoverPositionEnum.Top)) + TempZJ / 2
            ElseIf position = enumPosition.bottom Then
                hdfd = boardData.DownFace
                bhcDistance = CInt(boardData.GetBhc(CoverPositionEnum.Bottom)) + TempZJ / 2
            Else
                hdfd = boardData.UpFace
                bhcDistance = BoardThickness / 2
            End If
        Else
            If position = enumPosition.top Then
                hdfd = boardData.UpFace
            Else
                hdfd = boardData.DownFace
            End If
            bhcDistance = boardData.Bhc + TempZJ / 2
        End If
        Dim yFaceUpDirect As CxXYZ = hdfd.ComputeNormal * -1
        Dim downMoveCtr As CxFace = hdfd.Move(yFaceUpDirect * bhcDistance)
        Return downMoveCtr
    End Function


End Class
