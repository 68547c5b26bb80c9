''' <summary>
''' 表类型
''' </summary>
Public Enum ClassTableType
    ''' <summary>
    ''' The values run from 1 to 15 with no zero member, so an enum variable left at its default of
    ''' 0 matches none of them.
    ''' </summary>
    pub_cpt_type = 1
    pub_cpt_class = 2
    pub_cpt_item = 3
    pub_cpt_graphy = 4
    pub_cpt_item_param = 5
    ins_cpt_item = 6
    pub_cpt_item_property = 7
    ins_cpt_item_property = 8
    lay_cpt_item = 9
    lay_pole_param = 10
    lay_cpt_property = 11
    lay_tipBoard_param = 12
    prj_layer_sub = 13
    lay_param = 14
    pub_cpt_item1 = 15
End Enum
