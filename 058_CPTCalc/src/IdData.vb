' Declares the contracts that calculation-info objects implement, so callers can reach their
' solids, line graphics, supporting point, TQD-related values or host object without knowing the
' concrete type.
Imports CadLib
Imports CXSolidClass
Imports SqlDB
Public Interface ISolidCptInfo
    Inherits IIdCptInfo
    ReadOnly Property Solid() As CptSolid
End Interface
Public Interface ILineCptInfo
    ReadOnly Property LineGraphics() As GraphicsBlock
End Interface
Public Interface ISolidsCptInfo
    Inherits IIdCptInfo
    ''' <summary>
    ''' ReadOnly stops callers from replacing the list, but they can still add or remove CptSolid
    ''' items through the returned List(Of CptSolid).
    ''' </summary>
    ReadOnly Property Solids() As List(Of CptSolid)

End Interface
Public Interface ISupportingPoint
    ReadOnly Property SupportingPoint() As String
End Interface
Public Interface ITQDCptInfo
    ReadOnly Property TQD As Integer
    ReadOnly Property KSDJ As Integer
    ReadOnly Property IsMsx As Boolean
    ReadOnly Property hntType As String
    Sub InitTQD()
End Interface
Public Interface IXGCptInfo
    Inherits IIdCptInfo
    ReadOnly Property XGSolid() As CptSolid
End Interface
Public Interface ISubCptInfo
    ReadOnly Property Host() As BaseCptInfo
    Sub InitHost()
End Interface
''' <summary>
''' ISolidCptInfo, ISolidsCptInfo and IXGCptInfo inherit this Id. ILineCptInfo, ISupportingPoint,
''' ITQDCptInfo and ISubCptInfo do not.
''' </summary>
Public Interface IIdCptInfo
    ReadOnly Property Id() As Integer
End Interface
