''' <summary>
''' Deducted volume (Vol) and area (Module) per category, as the field comments say. None are
''' initialised, so a category never assigned reads 0, the same as a real zero deduction.
''' </summary>
Public Class VolumeModuleInfo
	Public interZJVol As Double ''垫层体积(柱)
	Public interZJModule As Double ''垫层面积(柱)
	Public interDlctVol As Double ''导流沟体积(坡道)
	Public interDlctModule As Double ''导流沟面积(坡道)
	Public interZDVol As Double ''砖胎膜体积(柱)
	Public interZDModule As Double ''砖胎膜面积(柱)
	Public interJCLVol As Double ''基础梁体积(柱)
	Public interJCLModule As Double ''基础梁面积(柱)
	Public interJsjVol As Double ''基础集土坑体积(柱)
	Public interJsjHoleVol As Double ''基础集土坑空体积(柱)
	Public interJsjModule As Double
	'顶面内放面积(柱)
	Public interTXJCModule As Double ''土方贴膜面积
	Public interTXJCVol As Double ''土方贴膜体积
	Public interMtjVol As Double ''模台基体积
	Public interMtjModule As Double ''模台基面积
	Public interDcVol As Double ''垫层体积
	Public interDcModule As Double ''垫层面积
	Public interZMVol As Double ''砖胎模体积
	Public interZMModule As Double ''砖胎模面积
	Public interPoleModule As Double ''集水坑的面积
	Public interPoleVol As Double ''集水坑的体积
	Public interHJDVol As Double ''地面换填体积
	Public interHJDModule As Double ''地面换填面积
	Public interJZMJVol As Double ''集水坑的面积
	Public interJZMJModule As Double ''集土坑的体积
	Public interWallVol As Double ''内墙面模板的体积(墙山体)
	Public interDGVol As Double ''栋高体积
	Public interDGModule As Double '' 栋高面积
	Public interFSModule As Double '放坡的面积
       Public interKJZVol As Double  ''扣减的构造柱体积
       Public interKJZModule As Double ''扣减的构造柱面积
       Public interQZVol As Double  ''扣减的圈梁体积
       Public interQZModule As Double ''扣减圈梁面积

       '***添加-过梁-垫块-一次根部筋***
       Public interGirderVol As Double  ''扣减的过梁体积
       Public interGirderModule As Double ''扣减过梁面积
       Public interLLVol As Double  ''扣减的垫块体积
       Public interLLModule As Double ''扣减垫块面积
       Public interTQVol As Double  ''扣减的托墙体积
       Public interTQModule As Double ''扣减托墙面积
       Public interXJBVol As Double  ''扣减的携筋板体积
       Public interXJBModule As Double ''扣减携筋板面积

   End Class
