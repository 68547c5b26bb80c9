' Holds dimension data read from DXF and draws aligned and radial dimensions by replaying the
' entities of the block named by BlockName, looked up in DxfInto.BlocksCol. Before each child
' entity is drawn, its colour is resolved under the DXF convention. "256" (BYLAYER) or an empty
' code takes the RGB of the dimension's layer from DxfInto.LayCol, and "0" (BYBLOCK) takes the
' dimension's own RGB. The R, G and B values are written onto the entities stored in the shared
' block, so they keep whatever colour the most recent dimension drawn from that block gave them.
Imports CadLib
Public Class DXFDimension
    Inherits DXFEntity
    Public BlockName As String
    Public x10 As Double
    Public y20 As Double
    Public x11 As Double
    Public y21 As Double
    Public x12 As Double
    Public y22 As Double
    Public type As Integer
    Public action As Integer
    Public text As String = ""
    Public text1 As String = ""
    Public DimtyleName As String
    Public textAngle As Double
    Public TextSZAngle As Double

    ''' <summary>
    ''' Copies the base entity fields and every DXFDimension field into Me. Fields declared in
    ''' subclasses, such as X13 or angle, are left unchanged.
    ''' </summary>
    Public Overloads Sub Copy(ByVal DxfDim As DXFDimension)

        Me.layerName = DxfDim.layerName
        Me.ltypeName = DxfDim.ltypeName
        Me.colorDXF = DxfDim.colorDXF
        Me.width = DxfDim.width
        Me.colorName = DxfDim.colorName

        Me.BlockName = DxfDim.BlockName
        Me.x10 = DxfDim.x10
        Me.y20 = DxfDim.y20
        Me.x11 = DxfDim.x11
        Me.y21 = DxfDim.y21
        Me.x12 = DxfDim.x12
        Me.y22 = DxfDim.y22
        Me.type = DxfDim.type
        Me.action = DxfDim.action
        Me.text = DxfDim.text
        Me.text1 = DxfDim.text1
        Me.textAngle = DxfDim.textAngle
        Me.TextSZAngle = DxfDim.TextSZAngle

        Me.DimtyleName = DxfDim.DimtyleName
    End Sub
End Class

''' <summary>
''' Adds four more coordinate pairs to DXFDimension and has no drawing code of its own.
''' </summary>
Public Class DXF3PointAngularDim
    Inherits DXFDimension

    Public x13 As Double
    Public y23 As Double
    Public x14 As Double
    Public y24 As Double
    Public x15 As Double
    Public y25 As Double
    Public x16 As Double
    Public y26 As Double

End Class

Public Class DXFAliDim
    Inherits DXFDimension

    Public X13 As Double
    Public Y23 As Double
    Public X14 As Double
    Public Y24 As Double
    Public BLN As Boolean = False
    Public angle As Double = 0
    Public angle1 As Double = 0

    Sub New()


    End Sub

    ''' <summary>
    ''' Passes the caller's insert straight through, so the block's entities are placed by the
    ''' enclosing insert rather than by this dimension's own point.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal scaling As Double)

        ' An unknown block name, or a block with no entities, draws nothing and raises no error.
        If DxfInto.BlocksCol.Contains(Me.BlockName) = False Then Exit Sub
        Dim blockObj As BlockClass = DxfInto.BlocksCol(Me.BlockName)
        If blockObj.entityCol Is Nothing = True OrElse blockObj.entityCol.Count = 0 Then Exit Sub

        For Each DxfObj As DXFEntity In blockObj.entityCol
            If DxfObj.colorDXF = "" Or DxfObj.colorDXF = "256" Then
                ' If the layer is missing from LayCol, the child keeps the RGB it already held,
                ' possibly one set by an earlier dimension.
                If DxfInto.LayCol.Contains(Me.layerName) = True Then
                    DxfObj.R = CType(DxfInto.LayCol(Me.layerName), LayerClass).R
                    DxfObj.G = CType(DxfInto.LayCol(Me.layerName), LayerClass).G
                    DxfObj.B = CType(DxfInto.LayCol(Me.layerName), LayerClass).B
                End If
            ElseIf DxfObj.colorDXF = "0" Then
                DxfObj.R = Me.R
                DxfObj.G = Me.G
                DxfObj.B = Me.B
            End If

            DxfObj.draw(cad, insert, dx, dy, scaling)
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing, so callers get no GraphicsBlock for an aligned dimension.
    ''' </summary>
    Public Overrides Function GetdrawObj(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal scaling As Double) As GraphicsBlock
        Dim blk As GraphicsBlock = Nothing
        Return blk

    End Function
    Public Overloads Overrides Sub draw(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If DxfInto.BlocksCol.Contains(Me.BlockName) = False Then Exit Sub
        Dim blockObj As BlockClass = DxfInto.BlocksCol(Me.BlockName)
        If blockObj.entityCol Is Nothing = True OrElse blockObj.entityCol.Count = 0 Then Exit Sub
        ' Without a caller-supplied insert, builds one at (x12, y22) carrying this block and layer
        ' name, and each child is drawn with it. For example, x12 = 10 and y22 = 5 gives an insert
        ' at (10, 5).
        Dim insert1 As New DXFInsert
        insert1.x = Me.x12
        insert1.y = Me.y22
        insert1.BlockName = Me.BlockName
        insert1.layerName = Me.layerName
        For Each DxfObj As DXFEntity In blockObj.entityCol
            If DxfObj.colorDXF = "" Or DxfObj.colorDXF = "256" Then
                If DxfInto.LayCol.Contains(Me.layerName) = True Then
                    DxfObj.R = CType(DxfInto.LayCol(Me.layerName), LayerClass).R
                    DxfObj.G = CType(DxfInto.LayCol(Me.layerName), LayerClass).G
                    DxfObj.B = CType(DxfInto.LayCol(Me.layerName), LayerClass).B
                End If
            ElseIf DxfObj.colorDXF = "0" Then
                DxfObj.R = Me.R
                DxfObj.G = Me.G
                DxfObj.B = Me.B
            End If
            DxfObj.draw(cad, insert1, dx, dy, Scaling)
        Next
    End Sub


End Class
''' <summary>
''' Declares no members and does not inherit DXFDimension.
''' </summary>
Public Class DXFRotatDim

End Class
Public Class DXFRadialDim
    Inherits DXFDimension

    Public X15 As Double
    Public y25 As Double
    Public lenght As Double

    Sub New()

    End Sub

    Public Overloads Overrides Sub draw(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        Dim no As Integer
        ' The layer must be a key of LoadCADClass.fnos; otherwise nothing is drawn, even if the
        ' block exists.
        If LoadCADClass.fnos.Contains(Me.layerName) = True Then
            no = LoadCADClass.fnos(Me.layerName)
        Else
            Exit Sub
        End If
        If DxfInto.BlocksCol.Contains(Me.BlockName) = False Then Exit Sub
        Dim blockObj As BlockClass = DxfInto.BlocksCol(Me.BlockName)
        If blockObj.entityCol Is Nothing = True OrElse blockObj.entityCol.Count = 0 Then Exit Sub
        For Each DxfObj As DXFEntity In blockObj.entityCol

            If DxfObj.colorDXF = "" Or DxfObj.colorDXF = "256" Then
                If DxfInto.LayCol.Contains(Me.layerName) = True Then
                    DxfObj.R = CType(DxfInto.LayCol(Me.layerName), LayerClass).R
                    DxfObj.G = CType(DxfInto.LayCol(Me.layerName), LayerClass).G
                    DxfObj.B = CType(DxfInto.LayCol(Me.layerName), LayerClass).B
                End If
            ElseIf DxfObj.colorDXF = "0" Then
                DxfObj.R = Me.R
                DxfObj.G = Me.G
                DxfObj.B = Me.B
            End If
            ' Children are drawn through the four-argument draw with no insert, unlike DXFAliDim,
            ' which wraps them in one at (x12, y22).
            DxfObj.draw(cad, dx, dy, Scaling)
        Next
    End Sub
End Class


''' <summary>
''' Adds two more coordinate pairs to DXFDimension and has no drawing code of its own.
''' </summary>
Public Class DXFOrdinateDim
    Inherits DXFDimension

    Public x13 As Double
    Public y23 As Double
    Public x14 As Double
    Public y24 As Double

End Class
