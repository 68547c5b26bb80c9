Namespace My.Resources

    Partial Public Module Resources

        Public ReadOnly Property _20_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_20_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _21() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_21", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _21_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_21_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _22() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_22", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _22_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_22_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _23() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_23", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _23_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_23_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _24_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_24_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _25() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_25", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _25_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_25_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _26() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_26", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _26_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_26_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _27() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_27", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _27_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_27_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _28() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_28", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _28_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_28_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _29() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_29", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _29_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_29_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _2土建流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2土建流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _2钢筋流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2钢筋流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _3_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _30_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_30_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _301() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_301", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _302() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_302", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _31() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_31", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _31_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_31_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _3土建流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3土建流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _3钢筋流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3钢筋流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _4_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _49() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_49", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _49_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_49_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _4土建流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4土建流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _4钢筋流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4钢筋流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _5_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _555() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_555", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _555_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_555_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _5D钢筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5D钢筋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _5D钢筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5D钢筋_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _5土建流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5土建流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _5钢筋流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5钢筋流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _6_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _6土建流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6土建流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _6钢筋流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6钢筋流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _7_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _7土建流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7土建流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _7钢筋流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7钢筋流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_8", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _8_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_8_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _8钢筋流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_8钢筋流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_9", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _9_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_9_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _9钢筋流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_9钢筋流程", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property _next() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_next", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property About() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("About", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property About_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("About_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property AdjustHeight() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AdjustHeight", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property AdjustHeight_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AdjustHeight_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property back() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("back", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property bbck() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bbck", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property bbck_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bbck_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Bbyl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bbyl", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Bbyl_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bbyl_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property BeamToColumn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BeamToColumn", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property BeamToColumn_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BeamToColumn_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property BFL() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BFL", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property BFL_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BFL_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Bhsz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bhsz", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Bhsz_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bhsz_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property brdc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("brdc", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property brdc2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("brdc2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property brsc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("brsc", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property brsc2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("brsc2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property bzfgfm() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bzfgfm", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property bzfgfm_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bzfgfm_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CAD_BZH() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CAD_BZH", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CAD_BZH_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CAD_BZH_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CAD_LMCZH() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CAD_LMCZH", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CAD_LMCZH_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CAD_LMCZH_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CheckChecked() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckChecked", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CheckIndeterminate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckIndeterminate", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CheckUnchecked() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckUnchecked", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property close() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("close", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property converted() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("converted", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property converted_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("converted_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Dcjj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dcjj", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Dcjj_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dcjj_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Dcsg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dcsg", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Dcsg_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dcsg_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Ddde() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Ddde", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Ddde_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Ddde_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Dgjcl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dgjcl", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Dgjcl_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dgjcl_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property dtxhjd() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dtxhjd", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fashion1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fashion1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fashion2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fashion2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fashion3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fashion3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fgdq() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fgdq", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fgdq_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fgdq_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fglg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fglg", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fglg_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fglg_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fglj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fglj", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fglj_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fglj_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fmfj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fmfj", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property fmfj_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("fmfj_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Gcjs() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gcjs", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Gcjs_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gcjs_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Gcsz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gcsz", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Gcsz_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gcsz_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Gdbr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gdbr", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
