' Builds new Revit element types chosen by an integer class id, and copies existing types on
' request. AddZsType and AddZsTypeByWidth follow the same path: open a transaction, pick a branch
' by class id, fetch an extensible-storage Entity by name through RevitDBOClass, build a floor,
' wall, roof, slab or filled-region type through a GeometryClass factory, often assign a
' CX-prefixed material, then attach the Entity to the new type. AddZsTypeByWidth passes a
' caller-supplied width to the factories in place of the built-in values and sets one extra
' property on two wall kinds. CopyZsType duplicates a type only when that type already carries a
' property entity.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports RevitDBOClass = RevitLibIxreVik.RevitDBOClass

Partial Public Class Decorate

    ''' <summary>
    ''' Returns the id of the new type, or Nothing when classid matches no branch or when any step
    ''' inside the Try throws. Sizes are fixed per branch here, and the wall-type branches pass no
    ''' size at all.
    ''' </summary>
    Public Shared Function AddZsType(doc As Document, classid As Integer) As ElementId
        ' All type and material creation runs inside this one transaction, so the Catch block can
        ' undo it as a unit. Start sits outside the Try, so if starting fails the exception goes
        ' to the caller and no message box is shown.
        Dim tr As New Transaction(doc, "NewType")
        tr.Start()
        Dim NewFlType As ElementType = Nothing
        Dim NewFlTypeId As ElementId = Nothing
        Try
            Dim MaterialName As String = ""
            Dim GCLX As String = ""
            Dim MaterialColor As Integer = 0

            Dim Entity As Entity = Nothing

            ' Each branch sets names, fetches an Entity by name, builds the type and, in most
            ' branches, assigns a material named with CX plus the part name. If classid matches no
            ' branch, NewFlType stays Nothing, the empty transaction is committed in Finally and
            ' Nothing is returned.
            Select Case classid
                Case Decorate.tpClassid
                    MaterialName = "TP"
                    GCLX = "天棚"
                    MaterialColor = 2852289
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    ' The two floor-type finish branches, tpClassid and ldmClassid, both pass the
                    ' fixed value 0.0131233 as the size argument. AddZsTypeByWidth passes the
                    ' caller's width in that position instead.
                    NewFlType = GeometryClass.NewFloorType(doc, 0.0131233, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX天棚")
                Case Decorate.ldmClassid
                    MaterialName = "LDM"
                    GCLX = "楼地面"
                    MaterialColor = 58339
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    NewFlType = GeometryClass.NewFloorType(doc, 0.0131233, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX楼地面")
                Case Decorate.tjxClassid
                    MaterialName = "TJX"
                    GCLX = "踢脚线"
                    MaterialColor = 16740207
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    ' From here the branches build wall types with NewDecorateWallType, which
                    ' takes no size argument. In this method the tp, ldm, tjx, nqm, qq and ldmqj
                    ' branches all fetch the same 装饰构件 entity, while the other branches look up an
                    ' entity under their own name.
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX踢脚线")
                Case Decorate.nqmClassid
                    MaterialName = "NQM"
                    GCLX = "内墙面"
                    MaterialColor = 12976326
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX内墙面")
                Case Decorate.qqClassid
                    MaterialName = "QQ"
                    GCLX = "墙裙"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX墙裙")
                Case Decorate.wqmClassid
                    MaterialName = "WQM"
                    GCLX = "外墙面"
                    MaterialColor = 33023
                    Entity = RevitDBOClass.GetEntity("外墙面", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX外墙面")
                Case Decorate.dlzmClassid
                    MaterialName = "ZMZS"
                    GCLX = "独立柱面"
                    MaterialColor = 8421440
                    Entity = RevitDBOClass.GetEntity("独立柱面", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX独立柱面")
                Case Decorate.tqbwClassid
                    MaterialName = "TQBW"
                    GCLX = "砼墙保温"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("砼墙保温", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX砼墙保温")
                Case Decorate.zqbwClassid
                    MaterialName = "ZQBW"
                    GCLX = "砖墙保温"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("砖墙保温", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX砖墙保温")
                Case Decorate.zbwClassid
                    MaterialName = "ZBW"
                    GCLX = "柱保温"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("柱保温", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX柱保温")
                Case Decorate.lbwClassid
                    MaterialName = "LBW"
                    GCLX = "梁保温"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("梁保温", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX梁保温")
                Case Decorate.wqfsClassid
                    MaterialName = "WQFS"
                    GCLX = "外墙防水"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("外墙防水", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX外墙防水")
                Case Decorate.jzmjClassid
                    MaterialName = "JZMJ"
                    GCLX = "建筑面积"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("建筑面积", doc, Nothing, "")
                    ' This branch makes a filled-region type and, unlike the finish branches above
                    ' it, calls no SetMaterial.
                    NewFlType = GeometryClass.NewFilledRegion(doc, MaterialName, True)
                Case Decorate.lczsClassid
                    MaterialName = "LCZS"
                    GCLX = "梁侧装饰"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("梁侧装饰", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX梁侧装饰")
                Case Decorate.dtjbClassid
                    MaterialName = "DTJB"
                    GCLX = "电梯井壁"
                    MaterialColor = 2565000
                    Entity = RevitDBOClass.GetEntity("电梯井壁", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX电梯井壁")
                ' This branch and every branch after it call no SetMaterial, so the types they
                ' build get no CX material in this method.
                Case Decorate.jsjClassid
                    MaterialName = "JSJ"
                    Entity = RevitDBOClass.GetEntity("外墙脚手架", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
                ' The roof and roof-upturn branches create the type before fetching the Entity.
                ' The order does not matter because GetEntity is never given the new type.
                Case Decorate.wmClassid
                    NewFlType = GeometryClass.NewRoofType(doc)
                    Entity = RevitDBOClass.GetEntity("屋面装饰", doc, Nothing, "")
                Case Decorate.wmqjClassid
                    NewFlType = GeometryClass.NewWMQJType(doc)
                    Entity = RevitDBOClass.GetEntity("屋面起卷", doc, Nothing, "")
                Case Decorate.floorClassid
                    MaterialName = "XJB"
                    Entity = RevitDBOClass.GetEntity("现浇板", doc, Nothing, "")
                    ' The floorClassid and baseFloorClassid branches share the built-in value
                    ' 0.65616798. NewFoundationSlabType takes it after the material name, while
                    ' NewFloorType takes it before.
                    NewFlType = GeometryClass.NewFloorType(doc, 0.65616798, MaterialName, True)
                Case Decorate.baseFloorClassid
                    MaterialName = "DB"
                    Entity = RevitDBOClass.GetEntity("筏板基础", doc, Nothing, "")
                    NewFlType = GeometryClass.NewFoundationSlabType(doc, MaterialName, 0.65616798, True)

                Case ldmqjClassid
                    MaterialName = "QJ"
                    GCLX = "楼地面起卷"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallType(doc, MaterialName, True)
            End Select

            ' The id is stored before AddProperty runs. If AddProperty then throws, the Catch
            ' block resets the id and rolls back, so the half-finished type does not come back to
            ' the caller.
            If NewFlType IsNot Nothing Then
                NewFlTypeId = NewFlType.Id
                RevitDBOClass.AddProperty(NewFlType, Entity)
            End If
        Catch ex As Exception
            ' The reset is needed because NewFlTypeId may already hold the new type's id. After
            ' RollBack that element is gone, so returning its id would hand the caller a dangling
            ' reference.
            NewFlTypeId = Nothing
            tr.RollBack()
            MsgBox("新建类型异常", , "异常")
        Finally
            ' Commit runs only when the transaction was not rolled back, so a type or material
            ' created before an exception does not stay in the document.
            If tr.GetStatus() = TransactionStatus.Started Then
                tr.Commit()
            End If
        End Try
        ' Nothing is the single failure signal here. An unknown classid, a factory that returns
        ' Nothing, and any caught exception all end with Nothing.
        Return NewFlTypeId
    End Function

    ''' <summary>
    ''' Follows the same branch table as AddZsType, but every factory that accepts a size gets
    ''' width, and the roof and roof-upturn factories are called through overloads that take it. The
    ''' filled-region branch ignores width. width is not checked here, so a zero or negative value
    ''' goes straight to the factories, and any exception they raise ends in the rollback path.
    ''' </summary>
    Public Shared Function AddZsTypeByWidth(doc As Document, classid As Integer, width As Double) As ElementId
        Dim tr As New Transaction(doc, "NewType")
        tr.Start()
        Dim NewFlType As ElementType = Nothing
        Dim NewFlTypeId As ElementId = Nothing
        Try
            Dim MaterialName As String = ""
            Dim GCLX As String = ""
            Dim MaterialColor As Integer = 0

            Dim Entity As Entity = Nothing

            ' This table runs parallel to the one in AddZsType. A new or changed class id has to
            ' be edited in both, or the two entry points will build different types for the same
            ' id.
            Select Case classid
                Case Decorate.tpClassid
                    MaterialName = "TP"
                    GCLX = "天棚"
                    MaterialColor = 2852289
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    ' For example, tpClassid with width 0.05 calls NewFloorType with 0.05 where
                    ' AddZsType passes 0.0131233, and then assigns the CX天棚 material.
                    NewFlType = GeometryClass.NewFloorType(doc, width, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX天棚")
                Case Decorate.ldmClassid
                    MaterialName = "LDM"
                    GCLX = "楼地面"
                    MaterialColor = 58339
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    NewFlType = GeometryClass.NewFloorType(doc, width, MaterialName, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX楼地面")
                Case Decorate.tjxClassid
                    MaterialName = "TJX"
                    GCLX = "踢脚线"
                    MaterialColor = 16740207
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    ' The wall branches call NewDecorateWallTypeByWidth, which takes width after
                    ' the material name. AddZsType's NewDecorateWallType has no size argument.
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX踢脚线")
                Case Decorate.nqmClassid
                    MaterialName = "NQM"
                    GCLX = "内墙面"
                    MaterialColor = 12976326
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX内墙面")
                Case Decorate.qqClassid
                    MaterialName = "QQ"
                    GCLX = "墙裙"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX墙裙")
                Case Decorate.wqmClassid
                    MaterialName = "WQM"
                    GCLX = "外墙面"
                    MaterialColor = 33023
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX外墙面")
                Case Decorate.dlzmClassid
                    MaterialName = "ZMZS"
                    GCLX = "独立柱面"
                    MaterialColor = 8421440
                    Entity = RevitDBOClass.GetEntity("独立柱面", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX独立柱面")
                Case Decorate.tqbwClassid
                    MaterialName = "TQBW"
                    GCLX = "砼墙保温"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("砼墙保温", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX砼墙保温")
                Case Decorate.zqbwClassid
                    MaterialName = "ZQBW"
                    GCLX = "砖墙保温"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("砖墙保温", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX砖墙保温")
                Case Decorate.zbwClassid
                    MaterialName = "ZBW"
                    GCLX = "柱保温"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("柱保温", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX柱保温")
                Case Decorate.lbwClassid
                    MaterialName = "LBW"
                    GCLX = "梁保温"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("梁保温", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX梁保温")
                Case Decorate.wqfsClassid
                    MaterialName = "WQFS"
                    GCLX = "外墙防水"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("外墙防水", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX外墙防水")
                Case Decorate.jzmjClassid
                    MaterialName = "JZMJ"
                    GCLX = "建筑面积"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("建筑面积", doc, Nothing, "")
                    NewFlType = GeometryClass.NewFilledRegion(doc, MaterialName, True)
                Case Decorate.lczsClassid
                    MaterialName = "LCZS"
                    GCLX = "梁侧装饰"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("梁侧装饰", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX梁侧装饰")
                Case Decorate.dtjbClassid
                    MaterialName = "DTJB"
                    GCLX = "电梯井壁"
                    MaterialColor = 2565000
                    Entity = RevitDBOClass.GetEntity("电梯井壁", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                    GeometryClass.SetMaterial(doc, NewFlType, "CX电梯井壁")
                Case Decorate.jsjClassid
                    MaterialName = "JSJ"
                    Entity = RevitDBOClass.GetEntity("外墙脚手架", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
                Case Decorate.wmClassid
                    ' Here width goes to NewRoofType and NewWMQJType, whereas AddZsType calls both
                    ' with doc alone.
                    NewFlType = GeometryClass.NewRoofType(doc, width)
                    Entity = RevitDBOClass.GetEntity("屋面装饰", doc, Nothing, "")
                Case Decorate.wmqjClassid
                    NewFlType = GeometryClass.NewWMQJType(doc, width)
                    Entity = RevitDBOClass.GetEntity("屋面起卷", doc, Nothing, "")
                Case Decorate.floorClassid
                    MaterialName = "XJB"
                    Entity = RevitDBOClass.GetEntity("现浇板", doc, Nothing, "")
                    NewFlType = GeometryClass.NewFloorType(doc, width, MaterialName, True)
                Case Decorate.baseFloorClassid
                    MaterialName = "DB"
                    Entity = RevitDBOClass.GetEntity("筏板基础", doc, Nothing, "")
                    NewFlType = GeometryClass.NewFoundationSlabType(doc, MaterialName, width, True)

                Case ldmqjClassid
                    MaterialName = "LDMQJ"
                    GCLX = "楼地面起卷"
                    MaterialColor = 2565282
                    Entity = RevitDBOClass.GetEntity("装饰构件", doc, Nothing, "")
                    NewFlType = GeometryClass.NewDecorateWallTypeByWidth(doc, MaterialName, width, True)
            End Select

            If NewFlType IsNot Nothing Then
                NewFlTypeId = NewFlType.Id
                RevitDBOClass.AddProperty(NewFlType, Entity)
                ' Only qqClassid and nqmClassid types get this extra property, and only through
                ' this method. It is set after AddProperty, so the value is written to a type that
                ' already has its Entity attached.
                If classid = Decorate.qqClassid OrElse classid = Decorate.nqmClassid Then
                    RevitDBOClass.SetPropertyValue(NewFlType, "依附墙体材质", "所有墙体通用", doc)
                End If
            End If
        Catch ex As Exception
            ' As in AddZsType, the id is cleared because the rollback removes the type it pointed
            ' to.
            NewFlTypeId = Nothing
            tr.RollBack()
            MsgBox("新建类型异常", , "异常")
        Finally
            If tr.GetStatus() = TransactionStatus.Started Then
                tr.Commit()
            End If
        End Try
        ' Returns the new type's id on success, or Nothing for an unmatched classid or any caught
        ' exception.
        Return NewFlTypeId
    End Function

    ''' <summary>
    ''' Returns the id of a copy of Type, or Type's own id when Type has no property entity or the
    ''' copy comes back as Nothing. A caller that must know whether a copy was made has to compare
    ''' the result with Type.Id. No transaction is opened in this method.
    ''' </summary>
    Public Shared Function CopyZsType(doc As Document, [Type] As Element) As ElementId
        Dim Entity As Entity = Nothing
        ' The entity acts as a gate: only types that already carry the property entity are
        ' duplicated, and all others are handed back unchanged.
        Entity = RevitDBOClass.GetPropertyEntity([Type])
        If Entity Is Nothing Then
            Return [Type].Id
        End If
        Dim ptype As String = RevitDBOClass.GetPropertyValue([Type], "构件类型", doc)
        ' The copy is requested under Type's current name, so any clash with an existing name is
        ' left for CopyElementType to handle.
        Dim name As String = [Type].Name
        Dim newType As ElementType = ComponentFunctionLib.GeometryClass.CopyElementType(doc, [Type], name)
        ' Falling back to the original id means that, for a non-null Type, this method returns an
        ' id rather than Nothing in every branch.
        If newType Is Nothing Then
            Return [Type].Id
        End If
        Return newType.Id
    End Function


End Class
