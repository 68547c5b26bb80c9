''' <summary>
''' Values start at 1, so a default ClassTableType of 0 matches no table.
''' </summary>
Public Enum ClassTableType
    pub_cpt_type = 1                '管线类型表
    pub_cpt_class = 2               '构件分类表
    pub_cpt_item = 3                '构件表
    pub_cpt_graphy = 4              '构件形状表
    pub_cpt_item_param = 5          '构件参数表
    ins_cpt_item = 6                '构件实例表
    pub_cpt_item_property = 7       '属性定义表
    ins_cpt_item_property = 8       '属性值表
    lay_cpt_item = 9                '图层构件表
    lay_pole_param = 10             '图层杆塔参数表
    lay_cpt_property = 11           '图层构件属性表
    lay_tipBoard_param = 12         '图层铭牌参数表
    prj_layer_sub = 13              '工程-图层-子图层属性表
    lay_param = 14                  '图层参数表
End Enum
