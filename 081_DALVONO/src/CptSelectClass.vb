' Turns a command value from CptNameEnumClass.CptType into a ComponentType and passes it to
' ReckonObj.SetComponentMode, which is where the workspace's mode actually changes. A caller first
' assigns ReckonObj and then calls SelectClick with a command. SelectClick evaluates one Select
' Case and makes at most one call. SelectClick writes neither public field and keeps nothing
' between calls. Most commands reach a mode of the same name, but several share a target or reach
' a differently named one, so the mapping has to be read case by case.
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
    ''' touches ReckonObj and leaves the current mode as it was. Each command enters the 074 mode
    ''' of its own name (LabMCD also for LayPC).
    ''' </summary>
    Public Sub SelectClick(ByVal CptName As CptNameEnumClass.CptType)
        ''定义轴网
        Select Case CptName
            ' Select Case evaluates CptName once, tests each Case in order and runs only the first
            ' match. There is no Case Else, so a command added to CptType without a Case here
            ' makes SelectClick do nothing for it. The grid commands from here through ManyOffSet
            ' each forward the ComponentType member spelled like the command.
            Case CptNameEnumClass.CptType.Assistanc
                ReckonObj.SetComponentMode(ComponentType.Assistanc)
            Case CptNameEnumClass.CptType.AxesDraw
                ReckonObj.SetComponentMode(ComponentType.AxesDraw)
            Case CptNameEnumClass.CptType.AxesMove
                ReckonObj.SetComponentMode(ComponentType.AxesMove)
            Case CptNameEnumClass.CptType.AxesDelete
                ReckonObj.SetComponentMode(ComponentType.AxesDelete)
            Case CptNameEnumClass.CptType.AxesLineAdd
                ReckonObj.SetComponentMode(ComponentType.AxesLineAdd)
            Case CptNameEnumClass.CptType.AxesLineDel
                ReckonObj.SetComponentMode(ComponentType.AxesLineDel)
            Case CptNameEnumClass.CptType.AxesLineMove
                ReckonObj.SetComponentMode(ComponentType.AxesLineMove)
            Case CptNameEnumClass.CptType.AxesLineRotate
                ReckonObj.SetComponentMode(ComponentType.AxesLineRotate)
            Case CptNameEnumClass.CptType.AxesRename
                ReckonObj.SetComponentMode(ComponentType.AxesRename)
            Case CptNameEnumClass.CptType.AxesLock
                ReckonObj.SetComponentMode(ComponentType.AxesLock)
            Case CptNameEnumClass.CptType.AxesExtenLine
                ReckonObj.SetComponentMode(ComponentType.AxesExtenLine)
            ' DrawZ, AutoPoleSet and CreatePole sit among the grid commands and also pass their
            ' own like-named modes. The grouping of cases in this Select has no effect on
            ' behavior.
            Case CptNameEnumClass.CptType.DrawZ
                ReckonObj.SetComponentMode(ComponentType.DrawZ)
            Case CptNameEnumClass.CptType.AutoPoleSet
                ReckonObj.SetComponentMode(ComponentType.AutoPoleSet)
            Case CptNameEnumClass.CptType.CreatePole
                ReckonObj.SetComponentMode(ComponentType.CreatePole)
            Case CptNameEnumClass.CptType.EddySet
                ReckonObj.SetComponentMode(ComponentType.EddySet)
            Case CptNameEnumClass.CptType.OffSet
                ReckonObj.SetComponentMode(ComponentType.OffSet)
            Case CptNameEnumClass.CptType.ManyOffSet
                ReckonObj.SetComponentMode(ComponentType.ManyOffSet)

                '墙

            Case CptNameEnumClass.CptType.DrawWall
                ' DrawWall has no mode of its own here. It enters CreateWall, the same mode the
                ' CreateWall command two lines below selects, so after this call ReckonObj cannot
                ' tell which of the two commands was used.
                ReckonObj.SetComponentMode(ComponentType.CreateWall)
            Case CptNameEnumClass.CptType.CreateWall
                ReckonObj.SetComponentMode(ComponentType.CreateWall)
            Case CptNameEnumClass.CptType.WallOff
                ReckonObj.SetComponentMode(ComponentType.WallOff)
            Case CptNameEnumClass.CptType.WallCopy
                ReckonObj.SetComponentMode(ComponentType.WallCopy)
            Case CptNameEnumClass.CptType.ArcWall
                ReckonObj.SetComponentMode(ComponentType.ArcWall)
            Case CptNameEnumClass.CptType.ArcWallThree
                ReckonObj.SetComponentMode(ComponentType.ArcWallThree)
            ' DTJB and CopyDTJB are spelled the same way in both enumerations, and each reaches
            ' its own mode.
            Case CptNameEnumClass.CptType.DTJB
                ReckonObj.SetComponentMode(ComponentType.DTJB)
            Case CptNameEnumClass.CptType.WallExtend
                ' The target is spelled WallExTend. Visual Basic identifiers ignore letter case,
                ' so this is the same member as WallExtend, and changing the case changes nothing.
                ReckonObj.SetComponentMode(ComponentType.WallExTend)
            Case CptNameEnumClass.CptType.CopyDTJB
                ReckonObj.SetComponentMode(ComponentType.CopyDTJB)
                '构件布置


            Case CptNameEnumClass.CptType.DrawGirder
                ' The girder commands start here, each reaching its like-named mode. DrawArcGirder
                ' and DrawArcGirder1 are distinct CptType values that lead to two distinct modes.
                ReckonObj.SetComponentMode(ComponentType.DrawGirder)
            Case CptNameEnumClass.CptType.CreateGirder
                ReckonObj.SetComponentMode(ComponentType.CreateGirder)
            Case CptNameEnumClass.CptType.OffGirder
                ReckonObj.SetComponentMode(ComponentType.OffGirder)
            Case CptNameEnumClass.CptType.DrawArcGirder
                ReckonObj.SetComponentMode(ComponentType.DrawArcGirder)
            Case CptNameEnumClass.CptType.DrawArcGirder1
                ReckonObj.SetComponentMode(ComponentType.DrawArcGirder1)
            Case CptNameEnumClass.CptType.BreakGirder
                '梁打断
                ReckonObj.SetComponentMode(ComponentType.BreakGirder)
            Case CptNameEnumClass.CptType.UnionGirder
                '梁联合
                ReckonObj.SetComponentMode(ComponentType.UnionGirder)
            Case CptNameEnumClass.CptType.SetTipGirder
                '设梁顶标高
                ReckonObj.SetComponentMode(ComponentType.SetTipGirder)
            ' GirderSize enters the GirderSize mode. The GirderSizeEdit command further down
            ' enters GirderBreakEdit instead, so the two are not paired in this mapping.
            Case CptNameEnumClass.CptType.GirderSize
                '设梁截面
                ReckonObj.SetComponentMode(ComponentType.GirderSize)
            Case CptNameEnumClass.CptType.GirderExtend
                '梁延伸
                ReckonObj.SetComponentMode(ComponentType.GirderExtend)
                '构件布置
            Case CptNameEnumClass.CptType.AutoBoard
                ' AutoBoard is one of the commands whose mode has a different name: it enters
                ' StyleBoard.
                ReckonObj.SetComponentMode(ComponentType.StyleBoard)
            Case CptNameEnumClass.CptType.SetBoard
                ReckonObj.SetComponentMode(ComponentType.SetBoard)
            Case CptNameEnumClass.CptType.ArcBoard
                ReckonObj.SetComponentMode(ComponentType.ArcBoard)
            Case CptNameEnumClass.CptType.OffBoard
                ReckonObj.SetComponentMode(ComponentType.OffBoard)

            ' BoardWD and BoardQG each pass straight through under the same name.
            Case CptNameEnumClass.CptType.BoardWD
                ReckonObj.SetComponentMode(ComponentType.BoardWD)
            Case CptNameEnumClass.CptType.BoardQG
                ReckonObj.SetComponentMode(ComponentType.BoardQG)
            Case CptNameEnumClass.CptType.Unionboard
                ' Letter case differs between Unionboard and UnionBoard. Visual Basic ignores it,
                ' so this is an ordinary same-name mapping.
                ReckonObj.SetComponentMode(ComponentType.UnionBoard)

            Case CptNameEnumClass.CptType.GirderSizeEdit
                ' GirderSizeEdit selects GirderBreakEdit. BreakGirder above selects BreakGirder,
                ' so the two commands lead to two different modes despite the similar target
                ' names.
                ReckonObj.SetComponentMode(ComponentType.GirderBreakEdit)

            Case CptNameEnumClass.CptType.Stairs
                ReckonObj.SetComponentMode(ComponentType.Stairs)

            Case CptNameEnumClass.CptType.LabMCD
                ' LabMCD and the LayPC case below both pass ComponentType.LabMCD, so
                ' SetComponentMode receives identical input for either command. Any difference
                ' between them would have to be handled before SelectClick is called.
                ReckonObj.SetComponentMode(ComponentType.LabMCD)
            Case CptNameEnumClass.CptType.MidLabMCD
                ReckonObj.SetComponentMode(ComponentType.MidLabMCD)
            Case CptNameEnumClass.CptType.LayConnerPC
                ReckonObj.SetComponentMode(ComponentType.LayConnerPC)
            Case CptNameEnumClass.CptType.LayPC
                ReckonObj.SetComponentMode(ComponentType.LabMCD)

            ' The decoration commands from RoomDeco through TBWC map one to one onto like-named
            ' modes. OutWallDeco and IntWallDeco still reach two separate modes here.
            Case CptNameEnumClass.CptType.RoomDeco
                ReckonObj.SetComponentMode(ComponentType.RoomDeco)
            Case CptNameEnumClass.CptType.OutWallDeco
                '内外墙也在一起
                ReckonObj.SetComponentMode(ComponentType.OutWallDeco)
            Case CptNameEnumClass.CptType.IntWallDeco
                '外墙是墙面装饰里面加的一部分 和内墙装饰一起 arr
                ReckonObj.SetComponentMode(ComponentType.IntWallDeco)
            Case CptNameEnumClass.CptType.GirderDeco
                '梁的凸出装修
                ReckonObj.SetComponentMode(ComponentType.GirderDeco)
            Case CptNameEnumClass.CptType.LabPoleDeco
                ReckonObj.SetComponentMode(ComponentType.LabPoleDeco)
            Case CptNameEnumClass.CptType.DrawDeco
                ReckonObj.SetComponentMode(ComponentType.DrawDeco)
            Case CptNameEnumClass.CptType.FloorGroundDeco
                ReckonObj.SetComponentMode(ComponentType.FloorGroundDeco)
            Case CptNameEnumClass.CptType.CeilingDeco
                ReckonObj.SetComponentMode(ComponentType.CeilingDeco)
            Case CptNameEnumClass.CptType.WMDeco
                ReckonObj.SetComponentMode(ComponentType.WMDeco)
            ' TipHomeHight must match a ComponentType member letter for letter, though not in
            ' case, or the project will not compile.
            Case CptNameEnumClass.CptType.TipHomeHight
                ReckonObj.SetComponentMode(ComponentType.TipHomeHight)

            Case CptNameEnumClass.CptType.WMQJ
                ReckonObj.SetComponentMode(ComponentType.WMQJ)
            Case CptNameEnumClass.CptType.TipCeiling
                ReckonObj.SetComponentMode(ComponentType.TipCeiling)
            Case CptNameEnumClass.CptType.TJXDeco
                ReckonObj.SetComponentMode(ComponentType.TJXDeco)
            Case CptNameEnumClass.CptType.DDTZ
                ReckonObj.SetComponentMode(ComponentType.DDTZ)
            Case CptNameEnumClass.CptType.TBWC
                ReckonObj.SetComponentMode(ComponentType.TBWC)


            ' GirderBW, PoleBW, CreateBW, OutWallFS and OutWallBW each forward the ComponentType
            ' member of the same name.
            Case CptNameEnumClass.CptType.GirderBW
                ReckonObj.SetComponentMode(ComponentType.GirderBW)
            Case CptNameEnumClass.CptType.PoleBW
                ReckonObj.SetComponentMode(ComponentType.PoleBW)
            Case CptNameEnumClass.CptType.CreateBW
                ReckonObj.SetComponentMode(ComponentType.CreateBW)
            Case CptNameEnumClass.CptType.OutWallFS
                ReckonObj.SetComponentMode(ComponentType.OutWallFS)
            Case CptNameEnumClass.CptType.OutWallBW
                ReckonObj.SetComponentMode(ComponentType.OutWallBW)



            ' The commands from WQJSJ through YX are all same-name mappings. JZMJ, JZMJXS and
            ' FGJZMJ are separate CptType values and reach separate modes.
            Case CptNameEnumClass.CptType.WQJSJ
                ReckonObj.SetComponentMode(ComponentType.WQJSJ)
            Case CptNameEnumClass.CptType.JZMJ
                ReckonObj.SetComponentMode(ComponentType.JZMJ)
            Case CptNameEnumClass.CptType.JZMJXS
                ReckonObj.SetComponentMode(ComponentType.JZMJXS)

            Case CptNameEnumClass.CptType.PZCD
                ReckonObj.SetComponentMode(ComponentType.PZCD)

            Case CptNameEnumClass.CptType.FGJZMJ
                ReckonObj.SetComponentMode(ComponentType.FGJZMJ)
            ' The blank line after this Case is only layout. The SetComponentMode call below it is
            ' still the body of the JSJXS case.
            Case CptNameEnumClass.CptType.JSJXS

                ReckonObj.SetComponentMode(ComponentType.JSJXS)
            ' lbqhjd is lower-case in both enumerations and passes through unchanged.
            Case CptNameEnumClass.CptType.lbqhjd
                ReckonObj.SetComponentMode(ComponentType.lbqhjd)
            Case CptNameEnumClass.CptType.KTB
                ReckonObj.SetComponentMode(ComponentType.KTB)
            Case CptNameEnumClass.CptType.MGSS
                ReckonObj.SetComponentMode(ComponentType.MGSS)
            Case CptNameEnumClass.CptType.YX
                ReckonObj.SetComponentMode(ComponentType.YX)


            ' DrawTTJ and the DJCT commands each map to their own modes. DJCT, DJCTOff and
            ' DJCTEddy are three separate targets.
            Case CptNameEnumClass.CptType.DrawTTJ
                ReckonObj.SetComponentMode(ComponentType.DrawTTJ)
            Case CptNameEnumClass.CptType.DJCT
                ReckonObj.SetComponentMode(ComponentType.DJCT)
            Case CptNameEnumClass.CptType.DJCTOff
                ReckonObj.SetComponentMode(ComponentType.DJCTOff)
            Case CptNameEnumClass.CptType.DJCTEddy
                ReckonObj.SetComponentMode(ComponentType.DJCTEddy)
            Case CptNameEnumClass.CptType.MTJ
                ReckonObj.SetComponentMode(ComponentType.MTJ)
            Case CptNameEnumClass.CptType.TipMTJ
                ReckonObj.SetComponentMode(ComponentType.TipMTJ)

            Case CptNameEnumClass.CptType.JCL
                ReckonObj.SetComponentMode(ComponentType.JCL)
            Case CptNameEnumClass.CptType.OffJCL
                ' OffJCL enters BaseOffJCL, whose name differs from the command. OffMTJ just below
                ' enters OffMTJ.
                ReckonObj.SetComponentMode(ComponentType.BaseOffJCL)
            Case CptNameEnumClass.CptType.OffMTJ
                ReckonObj.SetComponentMode(ComponentType.OffMTJ)
            Case CptNameEnumClass.CptType.BreakJCL
                ReckonObj.SetComponentMode(ComponentType.BreakJCL)
            Case CptNameEnumClass.CptType.DBFS
                ReckonObj.SetComponentMode(ComponentType.DBFS)
            Case CptNameEnumClass.CptType.CBFS
                ReckonObj.SetComponentMode(ComponentType.CBFS)
            Case CptNameEnumClass.CptType.SKFS
                ReckonObj.SetComponentMode(ComponentType.SKFS)
            Case CptNameEnumClass.CptType.UnionMTJ
                ReckonObj.SetComponentMode(ComponentType.UnionMTJ)
            Case CptNameEnumClass.CptType.QGMTJ
                ReckonObj.SetComponentMode(ComponentType.QGMTJ)

            ' dbhjd keeps its lower-case spelling, as lbqhjd does above.
            Case CptNameEnumClass.CptType.dbhjd
                ReckonObj.SetComponentMode(ComponentType.dbhjd)
            Case CptNameEnumClass.CptType.JKKW
                ReckonObj.SetComponentMode(ComponentType.JKKW)
            ' As with JSJXS, the blank line leaves the call below inside the JKQG case.
            Case CptNameEnumClass.CptType.JKQG

                ReckonObj.SetComponentMode(ComponentType.JKQG)
            Case CptNameEnumClass.CptType.JKHB
                ReckonObj.SetComponentMode(ComponentType.JKHB)

            ' JSJ and JSJEddy are separate modes, like DJCT and DJCTEddy.
            Case CptNameEnumClass.CptType.JSJ
                ReckonObj.SetComponentMode(ComponentType.JSJ)
            Case CptNameEnumClass.CptType.JSJEddy
                ReckonObj.SetComponentMode(ComponentType.JSJEddy)

            Case CptNameEnumClass.CptType.JCLSize
                ReckonObj.SetComponentMode(ComponentType.JCLSize)

            ' LabLoopGirder, LabReverseGirder, LabCrossGirder, AutoGirder, GirderLay, DrawCT and
            ' CTLay each pass their same-name mode. LayWallPole below is the exception in this
            ' run.
            Case CptNameEnumClass.CptType.LabLoopGirder
                ReckonObj.SetComponentMode(ComponentType.LabLoopGirder)
            Case CptNameEnumClass.CptType.LabReverseGirder
                ReckonObj.SetComponentMode(ComponentType.LabReverseGirder)
            Case CptNameEnumClass.CptType.LabCrossGirder
                ReckonObj.SetComponentMode(ComponentType.LabCrossGirder)
            Case CptNameEnumClass.CptType.AutoGirder
                ReckonObj.SetComponentMode(ComponentType.AutoGirder)
            Case CptNameEnumClass.CptType.GirderLay
                ReckonObj.SetComponentMode(ComponentType.GirderLay)
            Case CptNameEnumClass.CptType.DrawCT
                ReckonObj.SetComponentMode(ComponentType.DrawCT) '中间层
            Case CptNameEnumClass.CptType.CTLay
                ReckonObj.SetComponentMode(ComponentType.CTLay)
            Case CptNameEnumClass.CptType.LayWallPole
                ' LayWallPole enters WallPole, another case where the mode name differs from the
                ' command.
                ReckonObj.SetComponentMode(ComponentType.WallPole)
            Case CptNameEnumClass.CptType.DrawReverseGirder
                ReckonObj.SetComponentMode(ComponentType.DrawReverseGirder)
            ' AutoLoopGirder is separate from LabLoopGirder above, and each has its own mode.
            Case CptNameEnumClass.CptType.AutoLoopGirder
                ReckonObj.SetComponentMode(ComponentType.AutoLoopGirder)
            Case CptNameEnumClass.CptType.Line
        End Select
    End Sub

End Class
