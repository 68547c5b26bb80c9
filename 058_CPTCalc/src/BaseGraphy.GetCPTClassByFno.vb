' Maps a shape name string to a newly created BaseGraphy subclass instance and an integer type
' code. The caller passes a name and a BaseGraphy variable by reference. The single Select Case
' sets that variable to the matching subclass and returns the code. Names that match no Case give
' 0 and leave the caller's variable as it was. Several Cases create an object but assign no code,
' so they also return 0.
Imports CPTCalc.CPTShape

Partial Public Class BaseGraphy

    ''' <summary>
    ''' Returns the type code and passes the created object back through cptclass. A return of 0 has
    ''' two meanings: no Case matched and cptclass is untouched, or a Case matched that sets only
    ''' cptclass. Callers that need to tell these apart must also check whether cptclass changed.
    ''' </summary>
    Public Shared Function GetCPTClassByFno(ByVal className As String, ByRef cptclass As BaseGraphy) As Integer
        ' Starts at the Integer default of 0. Any Case below that does not assign rtnType
        ' therefore returns 0 even though it has replaced cptclass.
        Dim rtnType As Integer

        ' The name is compared against each Case list in order, and the first Case holding an
        ' equal string wins. Each list is read as separate names only where its strings are
        ' separated by commas.
        Select Case className
            Case "FD_zpLD1", "ZFM_GGY", "LGM_GGY_FG1", "LGM_GGY_FG2", "LGM_GGY_FG3", "LGM_GGY_FG4"
                ' Each call builds a new instance, so two lookups of the same name give two
                ' distinct objects. For example, "ZFM_GGY" yields a new PoleClass and returns 101.
                cptclass = New PoleClass
                rtnType = 101

                '墙面
            Case "FQ_zpLD1", "XQ_zpLD1", "LGQ_zpLD1", "FQB_zp", "HQB_zp", "LGQB_zp", "FQ_LD1", "XQ_lD1", "LGQ_ZMSB", "LGQ_ZPB", "LGQ_CMSB", "LGM_GGY_LD1", "LGM_GGY_FGB1"
                ' For example, "FQB_zp" sets cptclass to a new WallClass and the function returns
                ' 201.
                cptclass = New WallClass
                rtnType = 201

            Case "CGGZ_ZYG", "ZFGZ_ZYG", "CSLGZ_LD1", "LGM_GGY_FGB2", "LGW_GGY_FGB1", "GLC_ZYG_CJP"
                cptclass = New GriderClass
                rtnType = 302

            Case "DB_ZMSB", "DB_zpLD1", "DB_zpFD1", "DB_CMSB", "DW_ZMSB", "DW_CMSB", "DW_ZPFD", "DW_LD1", "DW_LD4B", "GLC_ZYG_CSL", "GLC_ZYG_PJJ", "DLC_GTHCJSL", "DLC_CLBLJSL", "FJC_GTHCJSL", "LCM_GTHCJSL", "LCM_CLBLJSL", "FJC_CLBLJSL", "CSLGW_ZY"
                cptclass = New BoardClass
                rtnType = 401

            Case "CSLOUTSIDEDW", "CSLINSIDEDW", "CSLINSIDEIDW", "LGM_ZY", "KG_GTHZJ_CJ1", "TH_GTHZJ_CJ1", "HC_GGY"
                cptclass = New DoorWindowClass
                rtnType = 501

            Case "LT_ZPFD", "LT_LD0", "LT_LD4B", "LT_LB_Hf", "LT_LB_ZBf", "Lt_LB_Hc", "Lt_Lb_ZBc", "Lt_LB_Hj", "Lt_LB_ZBj"
                cptclass = New DecorateClass
                rtnType = 601

                '房间
            Case "LT_LD1"
                ' rtnType is not assigned here, so "LT_LD1" yields a RoomDecorateClass but the
                ' function returns 0.
                cptclass = New RoomDecorateClass

            Case "FJ_FSK", "FCBZMR_PG1", "FJBW_PG1", "CSLGM_LD1", "CSLGM_ZPFD", "CSLGW_LD", "CSLGW_LD1"
                cptclass = New BaoWenClass
                rtnType = 604

            Case "CSLGW_LD2", "CSLGW_LD3", "CSLGW_ZYG_LD1", "CSLGW_ZYG_LD2", "CSLGW_ZYG_CJP", "CSLGW_ZYG_CSL"
                ' Codes are not grouped by order in this Select. This QFGGirderClass branch
                ' returns 309, near GriderClass's 302, but it sits among the 600 and 800 codes.
                cptclass = New QFGGirderClass
                rtnType = 309

            Case "CSLGW_ZY_LD1"
                cptclass = New TTJClass
                rtnType = 801

            Case "CSLGW_ZY_LD2"
                cptclass = New DLCTClass
                rtnType = 805

            Case "TH_GTHZJ_CSL", "ZFM_GTH_CJP1"
                cptclass = New MTJClass
                rtnType = 807

            Case "ZFM_GTH_CJP2"
                cptclass = New MTJJYClass
                rtnType = 808

            Case "ZFM_GTH_CJP3"
                cptclass = New JCLClass
                rtnType = 810

            Case "ZFM_GTH_CJP4"
                cptclass = New WQJSJClass
                ' The codes in this run do not rise with position: 808 and 810 are followed by
                ' 701, 703 and 705.
                rtnType = 701

            Case "KG_GTHZJ_CJP1"
                cptclass = New JZMJClass
                rtnType = 703

            Case "KG_GTHZJ_CJP2"
                cptclass = New PZCDClass
                rtnType = 705

            Case "CGDM_DBFS* DBFS_Ⅰ* DBFS_PG1"
                ' This Case holds one string literal, so only a name equal to that whole text,
                ' asterisks and spaces included, selects DBFSClass.
                cptclass = New DBFSClass
                rtnType = 813

            Case "CGDM_CBFS* CBFS_Ⅲ* CBFS1_PG"
                cptclass = New CBFSClass
                rtnType = 815

            Case "CGDM_SHFS* SHFS_Ⅱ* SHFS1_PG*SHFS_PG1"
                cptclass = New SKFSClass
                rtnType = 817

                '内隔墙
            Case "CGQ_NGQ_PG1"
                cptclass = New DBHJDClass
                ' The inner partition wall entries here return 708 and 820, codes that also sit
                ' apart from the nearby values.
                rtnType = 708

            Case "CGQ_LD1"
                cptclass = New LBQHJDClass
                rtnType = 820

                '地面
            Case "JKKW"
                cptclass = New JKKWClass
                rtnType = 822

            Case "KTB"
                cptclass = New KTBClass
                rtnType = 824

            Case "CGDM_JSJ"
                cptclass = New JSJClass
                rtnType = 827

            Case "CGDM_SS"
                cptclass = New SSClass
                rtnType = 829

            Case "CGDM_YX"
                cptclass = New YXClass
                rtnType = 833

                '楼梯
            Case "GGY_FJ_Lt", "BRGM_FJ", "BRGM_CSL", "BRGW_FJ"
                cptclass = New StairClass
                rtnType = 404

                '坡道
            Case "PD_PDSP"
                cptclass = New StepClass
                rtnType = 870

            Case "PD_TDXT"
                cptclass = New RampwayClass
                rtnType = 880

            Case "GB_LD1"
                cptclass = New FlashingClass
                rtnType = 890

            Case "RWC_BrRx"
                cptclass = New TrenchClass
                rtnType = 900

            Case "TYTG"
                cptclass = New CableClass
                rtnType = 901

            Case "TYTG_PG1"
                cptclass = New TYTGClass
                rtnType = 910

            Case "SBJC_PG1"
                cptclass = New SBJCClass
                rtnType = 920

            Case "YZZ*YZZ_PG1"
                cptclass = New YZZClass
                rtnType = 930

            Case "ZWY_CK"
                cptclass = New CKZClass
                rtnType = 931

            Case "ZWL_CK"
                cptclass = New CGZClass
                rtnType = 932

            Case "CGDM_RWS_XHBSD_CB"
                cptclass = New RGZClass
                rtnType = 933

            Case "CGDM_RWS_SW_CB"
                cptclass = New YPClass
                rtnType = 934

            Case "CGDM_RWS_LXD_CB"
                cptclass = New PointClass
                rtnType = 935

            Case "CGDM_RWS_LXX_CB"
                cptclass = New LineClass
                rtnType = 936

            Case "CGDM_DM_CB"
                cptclass = New FaceClass
                rtnType = 937

            Case "CGDM_QSH_CB"
                cptclass = New SolidClass
                rtnType = 938

            Case "CGDM_SYPMM"
                cptclass = New LJYClass
                rtnType = 939

            Case "CGDM_RWS_ZD_CB"
                cptclass = New ZDClass
                rtnType = 940

            Case "SJDM_FSY_XGJX"
                cptclass = New XGClass
                rtnType = 941

            Case "GGL_GGGL"
                cptclass = New GLClass
                rtnType = 951

            Case "RWC_BrRxGP"
                cptclass = New GPClass
                rtnType = 961

            Case "RAMP"
                cptclass = New GStairsClass
                rtnType = 971

            Case "ZZ"
                cptclass = New GZClass
                ' 950 sits below the 951 to 971 returned by the Cases just above it.
                rtnType = 950

                '墙的人防
            Case "RFQ"
                cptclass = New CivilAirDefenseWallClass
                rtnType = 942

            Case "XFDM_KG_PG1"
                cptclass = New DCClass
                rtnType = 943

            Case "DCX_JG*DZ_TH*DZ_ZM*TPM_ZMH*ZMB_JCM*DZM_JG*TPM_ZMS*FD_ZPHM*TPM_ZPYDM*TPM_ZPS*ZMB_ZMYDM*LZM_ZM*ZMB_ZMS*ZMB_ZPYDM*TZ_ZM*GGL_ZPJSJ*LZM_ZMB*FD_ZPSHM*FD_ZPYDM*BLB_BLF_BLJCM*ZBF_ZMSB*DZM_JJL*TPM_ZPH*DZM_JJ"
                ' As with the other Case labels that contain asterisks, this long literal is
                ' compared as a single string.
                cptclass = New BrickDieClass
                rtnType = 944

            Case "MYG"
                cptclass = New SteelPlateClass
                rtnType = 945

                '窗幔
            Case "HJSBD1"
                ' From here through the extinguisher Case, every branch sets cptclass but leaves
                ' rtnType at 0.
                cptclass = New CurtainClass

            Case "JDSBGW", "WYWWDQ", "KG_GTHZJ_CJP3", "KG_GTHZJ_CJP4", "KG_GTHZJ_CSL", "KG_GTH_CJP1"
                ' For example, "WYWWDQ" yields a new ElectricApplianceClass and still returns 0.
                cptclass = New ElectricApplianceClass()

                '家具
            Case "DLC", "KG_GTH_CJP2", "KG_GTH_CJP3", "TH_GTHZJ_CJP4", "HC_GTHZJ_CJP1", "HC_GTHZJ_CJP2", "HC_GTHZJ_CJP3", "HC_GTHZJ_CJP4", "DLC_GGY_CSL", "HLC_GGY_CSL", "HLC_GGY_PJJ", "FJC_CLBLJPJJ", "FJC_CLBLJCSL", "FJC_GTHCJPJJ"
                cptclass = New FurnitureClass()

            Case "XFDM_SJ_001"
                cptclass = New DoorLockClass

            Case "MPB_HBS"
                cptclass = New DoorplateVIClass

            Case "MG_LD1"
                cptclass = New DoorHeadVIClass

            Case "MJYHS_ZJ"
                cptclass = New LightBarClass

            Case "MZZZS_ZJ"
                cptclass = New ExteriorWallVIClass

                '仪表配件
            Case "LT_YBPJ", "FJC_GTHCJCSL"
                ' "FJC_GTHCJCSL" is a different string from "FJC_GTHCJSL" in the BoardClass list,
                ' so each name reaches its own class.
                cptclass = New MeterClass

            Case "LT_YY", "HLC_GGY_CJP"
                cptclass = New BathroomClass

            Case "MC_LD1"
                cptclass = New ExtinguisherClass

            Case Else
                ' This exits early without touching cptclass, so a Nothing the caller passed in
                ' stays Nothing.
                Return 0
        End Select

        ' Returns the code set by the matched Case, or 0 for the branches that set none.
        Return rtnType
    End Function

End Class
