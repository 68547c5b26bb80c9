Imports ComponentLib

''' <summary>
''' Maps each drafting command to the component-editing mode the workspace should enter. This class
''' only chooses the mode. Every branch hands the change to ReckonObj.SetComponentMode.
''' </summary>
Public Class CptSelectClass
    ''' <summary>
    ''' Must be assigned before SelectClick is called with any listed command. If it is Nothing, the
    ''' matching SetComponentMode call throws a NullReferenceException.
    ''' </summary>
    Public ReckonObj As ReckonFormClass
    Public CtlProper As UserCtlProper
    ''' <summary>
    ''' Each listed command makes exactly one SetComponentMode call. A value with no Case never
    ''' touches ReckonObj and leaves the current mode as it was. Command names and mode names often
    ''' differ, so look up the mapping here rather than going by the command name.
    ''' </summary>
    Public Sub SelectClick(ByVal CptName As CptNameEnumClass.CptType)
        ''定义轴网
        Select Case CptName
            Case CptNameEnumClass.CptType.Assistanc
                ReckonObj.SetComponentMode(ComponentType.Assistant)
            Case CptNameEnumClass.CptType.AxesDraw
                ' AxesDraw enters AxesCreate. The AxesLine* commands have their own modes,
                ' separate from the whole-grid Axes* modes.
                ReckonObj.SetComponentMode(ComponentType.AxesCreate)
            Case CptNameEnumClass.CptType.AxesMove
                ReckonObj.SetComponentMode(ComponentType.AxesMove)
            Case CptNameEnumClass.CptType.AxesDelete
                ReckonObj.SetComponentMode(ComponentType.AxesDelete)
            Case CptNameEnumClass.CptType.AxesLineAdd
                ReckonObj.SetComponentMode(ComponentType.AxesLineCreate)
            Case CptNameEnumClass.CptType.AxesLineDel
                ReckonObj.SetComponentMode(ComponentType.AxesLineDeleate)
            Case CptNameEnumClass.CptType.AxesLineMove
                ReckonObj.SetComponentMode(ComponentType.AxesLineMove)
            Case CptNameEnumClass.CptType.AxesLineRotate
                ReckonObj.SetComponentMode(ComponentType.AxesLineRotate)
            Case CptNameEnumClass.CptType.AxesRename
                ReckonObj.SetComponentMode(ComponentType.AxesNewName)
            Case CptNameEnumClass.CptType.AxesLock
                ReckonObj.SetComponentMode(ComponentType.AxesLock)
            Case CptNameEnumClass.CptType.AxesExtenLine
                ReckonObj.SetComponentMode(ComponentType.AxesExtenLine)
            Case CptNameEnumClass.CptType.DrawZ
                ReckonObj.SetComponentMode(ComponentType.CreateZ)
            Case CptNameEnumClass.CptType.AutoPoleSet
                ReckonObj.SetComponentMode(ComponentType.AutoPoleSet)
            Case CptNameEnumClass.CptType.CreatePole
                ReckonObj.SetComponentMode(ComponentType.CreatePole)
            Case CptNameEnumClass.CptType.EddySet
                ' EddySet enters the arc-column mode CreateArcPole. OffSet enters OffPole and
                ' ManyOffSet enters ManyPoleOff.
                ReckonObj.SetComponentMode(ComponentType.CreateArcPole)
            Case CptNameEnumClass.CptType.OffSet
                ReckonObj.SetComponentMode(ComponentType.OffPole)
            Case CptNameEnumClass.CptType.ManyOffSet
                ReckonObj.SetComponentMode(ComponentType.ManyPoleOff)

                '墙

            Case CptNameEnumClass.CptType.DrawWall
                ' DrawWall takes the CreateWall mode, while the CreateWall command enters
                ' CreateBatchWall. Swapping these would change which tool each command opens.
                ReckonObj.SetComponentMode(ComponentType.CreateWall)
            Case CptNameEnumClass.CptType.CreateWall
                ReckonObj.SetComponentMode(ComponentType.CreateBatchWall)
            Case CptNameEnumClass.CptType.WallOff
                ReckonObj.SetComponentMode(ComponentType.WallOff)
            Case CptNameEnumClass.CptType.WallCopy
                ReckonObj.SetComponentMode(ComponentType.CreateCopyWall)
            Case CptNameEnumClass.CptType.ArcWall
                ReckonObj.SetComponentMode(ComponentType.CreateArcWall)
            Case CptNameEnumClass.CptType.ArcWallThree
                ReckonObj.SetComponentMode(ComponentType.CreateArcWallThree)
            Case CptNameEnumClass.CptType.DTJB
                ' DTJB and CopyDTJB are a pair, entering ChangeWall and CopyChangeWall
                ' respectively.
                ReckonObj.SetComponentMode(ComponentType.ChangeWall)
            Case CptNameEnumClass.CptType.WallExtend
                ReckonObj.SetComponentMode(ComponentType.ExtendWall)
            Case CptNameEnumClass.CptType.CopyDTJB
                ReckonObj.SetComponentMode(ComponentType.CopyChangeWall)
                '构件布置


            Case CptNameEnumClass.CptType.DrawGirder
                ' DrawGirder enters BracketGirder rather than a Create* mode. CreateGirder is the
                ' command that enters CreateLoopGirder.
                ReckonObj.SetComponentMode(ComponentType.BracketGirder)
            Case CptNameEnumClass.CptType.CreateGirder
                ReckonObj.SetComponentMode(ComponentType.CreateLoopGirder)
            Case CptNameEnumClass.CptType.OffGirder
                ReckonObj.SetComponentMode(ComponentType.OffLoopGirder)
            Case CptNameEnumClass.CptType.DrawArcGirder
                ReckonObj.SetComponentMode(ComponentType.ClickArcGirder)
            Case CptNameEnumClass.CptType.DrawArcGirder1
                ' DrawArcGirder1 enters ThreeArcGirder, while DrawArcGirder enters ClickArcGirder.
                ReckonObj.SetComponentMode(ComponentType.ThreeArcGirder)
            Case CptNameEnumClass.CptType.BreakGirder
                '梁打断
                ReckonObj.SetComponentMode(ComponentType.SetBreakBeam)
            Case CptNameEnumClass.CptType.UnionGirder
                '梁联合
                ReckonObj.SetComponentMode(ComponentType.SetUnionBeam)
            Case CptNameEnumClass.CptType.SetTipGirder
                '设梁顶标高
                ReckonObj.SetComponentMode(ComponentType.SetGirderTop)
            Case CptNameEnumClass.CptType.GirderSize
                '设梁截面
                ReckonObj.SetComponentMode(ComponentType.SetSectionBeam)
            Case CptNameEnumClass.CptType.GirderExtend
                '梁延伸
                ReckonObj.SetComponentMode(ComponentType.SetExtendGirder)
                '构件布置
            Case CptNameEnumClass.CptType.AutoBoard
                ' AutoBoard enters AutomicCreateFloor and SetBoard enters CreateFloor.
                ReckonObj.SetComponentMode(ComponentType.AutomicCreateFloor)
            Case CptNameEnumClass.CptType.SetBoard
                ReckonObj.SetComponentMode(ComponentType.CreateFloor)
            Case CptNameEnumClass.CptType.ArcBoard
                ReckonObj.SetComponentMode(ComponentType.CreateArcFloor)
            Case CptNameEnumClass.CptType.OffBoard
                ReckonObj.SetComponentMode(ComponentType.OffFloor)

            Case CptNameEnumClass.CptType.BoardWD
                ReckonObj.SetComponentMode(ComponentType.HoardHand)
            Case CptNameEnumClass.CptType.BoardQG
                ReckonObj.SetComponentMode(ComponentType.CreateUnderHoard)
            Case CptNameEnumClass.CptType.Unionboard
                ReckonObj.SetComponentMode(ComponentType.UnionFloor)

            Case CptNameEnumClass.CptType.GirderSizeEdit
                ' GirderSizeEdit enters EditSectionBeam, which is separate from the SetSectionBeam
                ' mode that GirderSize uses.
                ReckonObj.SetComponentMode(ComponentType.EditSectionBeam)

            Case CptNameEnumClass.CptType.Stairs
                ReckonObj.SetComponentMode(ComponentType.CreateStair)

            Case CptNameEnumClass.CptType.LabMCD
                ' LabMCD and LayPC both enter PlaceMainRebar, so the two commands give the same
                ' mode. Changing one of these mappings does not change the other.
                ReckonObj.SetComponentMode(ComponentType.PlaceMainRebar)
            Case CptNameEnumClass.CptType.MidLabMCD
                ReckonObj.SetComponentMode(ComponentType.PlaceSubRebar)
            Case CptNameEnumClass.CptType.LayConnerPC
                ' LayConnerPC enters PlaceHatRebar and MidLabMCD enters PlaceSubRebar. Only LabMCD
                ' and LayPC share a mode.
                ReckonObj.SetComponentMode(ComponentType.PlaceHatRebar)
            Case CptNameEnumClass.CptType.LayPC
                ReckonObj.SetComponentMode(ComponentType.PlaceMainRebar)

            Case CptNameEnumClass.CptType.RoomDeco
                ReckonObj.SetComponentMode(ComponentType.SetRoomDecoration)
            Case CptNameEnumClass.CptType.OutWallDeco
                '内外墙也在一起
                ReckonObj.SetComponentMode(ComponentType.WallDecoration)
            Case CptNameEnumClass.CptType.IntWallDeco
                '外墙是墙面装饰里面加的一部分 和内墙装饰一起 arr
                ReckonObj.SetComponentMode(ComponentType.WallOutDecoration)
            Case CptNameEnumClass.CptType.GirderDeco
                '梁的凸出装修
                ReckonObj.SetComponentMode(ComponentType.BeamProturde)
            Case CptNameEnumClass.CptType.LabPoleDeco
                ReckonObj.SetComponentMode(ComponentType.PoleDecoration)
            Case CptNameEnumClass.CptType.DrawDeco
                ReckonObj.SetComponentMode(ComponentType.MakeBoardBM)
            Case CptNameEnumClass.CptType.FloorGroundDeco
                ReckonObj.SetComponentMode(ComponentType.FloorGDecoration)
            Case CptNameEnumClass.CptType.CeilingDeco
                ReckonObj.SetComponentMode(ComponentType.CeilingDecoration)
            Case CptNameEnumClass.CptType.WMDeco
                ReckonObj.SetComponentMode(ComponentType.WMDecoration)
            Case CptNameEnumClass.CptType.TipHomeHight
                ReckonObj.SetComponentMode(ComponentType.HomedHeight)

            Case CptNameEnumClass.CptType.WMQJ
                ReckonObj.SetComponentMode(ComponentType.CreateOutWallTrim)
            Case CptNameEnumClass.CptType.TipCeiling
                ReckonObj.SetComponentMode(ComponentType.CreateCeilHeight)
            Case CptNameEnumClass.CptType.TJXDeco
                ReckonObj.SetComponentMode(ComponentType.CarDecoration)
            Case CptNameEnumClass.CptType.DDTZ
                ReckonObj.SetComponentMode(ComponentType.SetRoomAreaAdj)
            Case CptNameEnumClass.CptType.TBWC
                ReckonObj.SetComponentMode(ComponentType.WallDecBackDesign)


            Case CptNameEnumClass.CptType.GirderBW
                ReckonObj.SetComponentMode(ComponentType.BeamDecoration)
            Case CptNameEnumClass.CptType.PoleBW
                ReckonObj.SetComponentMode(ComponentType.PoleInsulation)
            Case CptNameEnumClass.CptType.CreateBW
                ReckonObj.SetComponentMode(ComponentType.CreateCeilingDecoration)
            Case CptNameEnumClass.CptType.OutWallFS
                ReckonObj.SetComponentMode(ComponentType.WallDecPapersNr)
            Case CptNameEnumClass.CptType.OutWallBW
                ReckonObj.SetComponentMode(ComponentType.WallDecPapers)



            Case CptNameEnumClass.CptType.WQJSJ
                ReckonObj.SetComponentMode(ComponentType.WqjDetailFm)
            Case CptNameEnumClass.CptType.JZMJ
                ReckonObj.SetComponentMode(ComponentType.AreaMjDetailFm)
            Case CptNameEnumClass.CptType.JZMJXS
                ReckonObj.SetComponentMode(ComponentType.AreaMjXsSetFm)

            Case CptNameEnumClass.CptType.PZCD
                ReckonObj.SetComponentMode(ComponentType.RoofAreaFm)

            Case CptNameEnumClass.CptType.FGJZMJ
                ReckonObj.SetComponentMode(ComponentType.NormalAreaFm)
            Case CptNameEnumClass.CptType.JSJXS

                ' JSJXS enters EngineerFm, not the EngineeringBase mode that JSJ uses further
                ' down.
                ReckonObj.SetComponentMode(ComponentType.EngineerFm)
            Case CptNameEnumClass.CptType.lbqhjd
                ReckonObj.SetComponentMode(ComponentType.newtable8)
            Case CptNameEnumClass.CptType.KTB
                ReckonObj.SetComponentMode(ComponentType.NewAreaFm)
            Case CptNameEnumClass.CptType.MGSS
                ReckonObj.SetComponentMode(ComponentType.newtable)
            Case CptNameEnumClass.CptType.YX
                ReckonObj.SetComponentMode(ComponentType.newtable7)


            Case CptNameEnumClass.CptType.DrawTTJ
                ' DrawTTJ enters CreateStep. DJCT, DJCTOff and DJCTEddy enter StepCT, StepCTOff
                ' and StepCTArc.
                ReckonObj.SetComponentMode(ComponentType.CreateStep)
            Case CptNameEnumClass.CptType.DJCT
                ReckonObj.SetComponentMode(ComponentType.StepCT)
            Case CptNameEnumClass.CptType.DJCTOff
                ReckonObj.SetComponentMode(ComponentType.StepCTOff)
            Case CptNameEnumClass.CptType.DJCTEddy
                ReckonObj.SetComponentMode(ComponentType.StepCTArc)
            Case CptNameEnumClass.CptType.MTJ
                ' MTJ enters CreateNc, TipMTJ enters SetNcTop and OffMTJ enters OffNc.
                ReckonObj.SetComponentMode(ComponentType.CreateNc)
            Case CptNameEnumClass.CptType.TipMTJ
                ReckonObj.SetComponentMode(ComponentType.SetNcTop)

            Case CptNameEnumClass.CptType.JCL
                ReckonObj.SetComponentMode(ComponentType.CreateJCL)
            Case CptNameEnumClass.CptType.OffJCL
                ReckonObj.SetComponentMode(ComponentType.OffJCL)
            Case CptNameEnumClass.CptType.OffMTJ
                ReckonObj.SetComponentMode(ComponentType.OffNc)
            Case CptNameEnumClass.CptType.BreakJCL
                ' BreakJCL enters BreakConstruction. UnionMTJ further down enters
                ' UnionConstruction.
                ReckonObj.SetComponentMode(ComponentType.BreakConstruction)
            Case CptNameEnumClass.CptType.DBFS
                ReckonObj.SetComponentMode(ComponentType.SlabDemping)
            Case CptNameEnumClass.CptType.CBFS
                ReckonObj.SetComponentMode(ComponentType.BracketDemping)
            Case CptNameEnumClass.CptType.SKFS
                ReckonObj.SetComponentMode(ComponentType.HolesDemping)
            Case CptNameEnumClass.CptType.UnionMTJ
                ReckonObj.SetComponentMode(ComponentType.UnionConstruction)
            Case CptNameEnumClass.CptType.QGMTJ
                ReckonObj.SetComponentMode(ComponentType.CreateUnderNc)

            Case CptNameEnumClass.CptType.dbhjd
                ReckonObj.SetComponentMode(ComponentType.AroundLoopNc)
            Case CptNameEnumClass.CptType.JKKW
                ReckonObj.SetComponentMode(ComponentType.CreateMountC)
            Case CptNameEnumClass.CptType.JKQG

                ReckonObj.SetComponentMode(ComponentType.PitRibDecoration)
            Case CptNameEnumClass.CptType.JKHB
                ReckonObj.SetComponentMode(ComponentType.CreateFoundationWall)

            Case CptNameEnumClass.CptType.JSJ
                ReckonObj.SetComponentMode(ComponentType.EngineeringBase)
            Case CptNameEnumClass.CptType.JSJEddy
                ' JSJEddy enters EngineeringCtBase, next to the EngineeringBase mode used by JSJ.
                ReckonObj.SetComponentMode(ComponentType.EngineeringCtBase)

            Case CptNameEnumClass.CptType.JCLSize
                ReckonObj.SetComponentMode(ComponentType.SetSectionJCL)

            Case CptNameEnumClass.CptType.LabLoopGirder
                ReckonObj.SetComponentMode(ComponentType.PlaceGirder)
            Case CptNameEnumClass.CptType.LabReverseGirder
                ReckonObj.SetComponentMode(ComponentType.PlaceOverTurnedGirder)
            Case CptNameEnumClass.CptType.LabCrossGirder
                ReckonObj.SetComponentMode(ComponentType.PlaceCrossGirder)
            Case CptNameEnumClass.CptType.AutoGirder
                ReckonObj.SetComponentMode(ComponentType.AutomicPlaceGirder)
            Case CptNameEnumClass.CptType.GirderLay
                ReckonObj.SetComponentMode(ComponentType.PlaceLayGirder)
            Case CptNameEnumClass.CptType.DrawCT
                ' DrawCT enters CreatePlaceConstruction, while CTLay enters PlaceConstruction.
                ReckonObj.SetComponentMode(ComponentType.CreatePlaceConstruction) '中间层
            Case CptNameEnumClass.CptType.CTLay
                ReckonObj.SetComponentMode(ComponentType.PlaceConstruction)
            Case CptNameEnumClass.CptType.LayWallPole
                ReckonObj.SetComponentMode(ComponentType.PlaceWallPole)
            Case CptNameEnumClass.CptType.DrawReverseGirder
                ' DrawReverseGirder enters CreateOverTurnedGirder. LabReverseGirder above enters
                ' PlaceOverTurnedGirder.
                ReckonObj.SetComponentMode(ComponentType.CreateOverTurnedGirder)
            Case CptNameEnumClass.CptType.AutoLoopGirder
                ' AutoLoopGirder enters AutomicLoopGirder, which is separate from the
                ' AutomicPlaceGirder mode used by AutoGirder.
                ReckonObj.SetComponentMode(ComponentType.AutomicLoopGirder)
            Case CptNameEnumClass.CptType.Line
        End Select
    End Sub

End Class
