''' <summary>
''' Defines fixed integer codes for operation kinds, grouped in blocks by name family: 0 to 10 for
''' Axes, the 100s for DrawZ, poles and offsets, the 200s for walls, the 300s for girders, the 400s
''' for boards and the 600s for Deco items, with further groups in the 500s, 700s, 800s and 900s,
''' and Line at 10000. Numbers are not in declaration order: 313 to 322 come before 305, and values
''' such as 3, 401, 402 and 405 are unused. Assistanc and None both equal 1000, so comparing values
''' cannot tell them apart. Changing a number changes what every stored or compared code means.
''' </summary>
Public Class CptNameEnumClass
    Public Enum CptType As Integer
        AxesDraw = 0
        AxesMove = 1
        AxesDelete = 2
        AxesLineAdd = 4
        AxesLineDel = 5
        AxesLineMove = 6
        AxesLineRotate = 7
        AxesRename = 8
        AxesLock = 9    '锁定轴线
        AxesExtenLine = 10  '延长轴线

        DrawZ = 100  '自由画柱
        AutoPoleSet = 101
        CreatePole = 102
        EddySet = 103
        OffSet = 104
        ManyOffSet = 105  '批量偏移

        DrawWall = 200
        CreateWall = 201
        WallOff = 202
        WallCopy = 203
        ArcWall = 204
        ArcWallThree = 205
        DTJB = 206
        WallExtend = 207
        CopyDTJB = 208

        DrawGirder = 300
        CreateGirder = 301
        OffGirder = 302
        DrawArcGirder = 303
        DrawArcGirder1 = 304


        BreakGirder = 313
        UnionGirder = 314
        SetTipGirder = 315
        GirderSize = 320
        GirderExtend = 321
        GirderSizeEdit = 322

        LabLoopGirder = 305
        LabReverseGirder = 306
        LabCrossGirder = 307
        AutoGirder = 308
        GirderLay = 309


        DrawCT = 310
        CTLay = 311
        DrawReverseGirder = 312
        LayWallPole = 350
        AutoLoopGirder = 351

        AutoBoard = 400
        SetBoard = 403
        ArcBoard = 404

        OffBoard = 406
        BoardWD = 407
        BoardQG = 408
        Unionboard = 409
        Stairs = 410

        LabMCD = 500
        MidLabMCD = 501
        LayConnerPC = 502
        LayPC = 503


        RoomDeco = 600
        OutWallDeco = 601
        IntWallDeco = 602
        LabPoleDeco = 603
        GirderDeco = 604
        DrawDeco = 605


        FloorGroundDeco = 606
        CeilingDeco = 607
        WMDeco = 608
        TipHomeHight = 609
        WMQJ = 610
        TipCeiling = 611
        TJXDeco = 612
        TBWC = 613
        GirderBW = 614
        PoleBW = 615
        CreateBW = 617
        OutWallFS = 618
        OutWallBW = 619
        DDTZ = 620


        ' 2008.4.29
        WQJSJ = 700
        JZMJ = 701
        JZMJXS = 702
        PZCD = 703
        FGJZMJ = 704
        JSJXS = 705   '间距线
        lbqhjd = 706
        '开天窗、柱bz、留门窗
        KTB = 707
        '绘管设施、绘洞、绘孔 (从DrawSKFS.vb emun_jbtype里面复制几项过来)
        '2009-9-3
        MGSS = 708
        YX = 709  '烟气等
        '地梁计算
        DrawTTJ = 800
        DJCT = 801   '地基础构
        DJCTOff = 802  '地基础偏移
        DJCTEddy = 803  '地基础变号 
        MTJ = 804  '主面筋
        JCL = 805     '夹层梁
        OffJCL = 806
        OffMTJ = 807
        BreakJCL = 808
        DBFS = 809
        CBFS = 810
        SKFS = 811
        UnionMTJ = 812 '面筋合并
        QGMTJ = 813  '桥梁顶加强面筋
        dbhjd = 814
        JKKW = 815  '绘绝对孔位
        JKQG = 816 '绘绝对墙顾
        JKHB = 817 '绘绝对横板
        JSJ = 818   '构件加碳筋
        JSJEddy = 819 '加碳筋变号
        JCLSize = 820 '夹层梁等截面
        TipMTJ = 821
        ChangeName = 901

        '2011-3-16
        ComHeight = 902

        ComReBoard = 903
        ComDQ = 904
        Assistanc = 1000    '辅助
        SizeLen = 905
        CPTFind = 906
        SCPTCal = 907
        ZDYArea = 908  '自定义面积
        ComSizeChangeClass = 909   '构件统改截面
        None = 1000
        Line = 10000
    End Enum
End Class
