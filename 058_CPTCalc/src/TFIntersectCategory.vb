''' <summary>
''' Holds one Collection per element kind, each created empty with the instance. The fields follow
''' TFDeductionSetting's flags one for one, for example colIntersectJKKWTF for isJKKW. Every name
''' except colIntersectZJ ends in TF.
''' </summary>
Public Class TFIntersectCategory
       '垫层交筋、模板交筋、承重交筋.构造柱直线、过梁、垫块钢筋和一次根部钢筋扣减...加钢筋加建筑墙碰撞异常..
       Public colIntersectJKKWTF As New Collection
       Public colIntersectMTJTF As New Collection
       Public colIntersectZJ As New Collection
       Public colIntersectDLJCTF As New Collection
	Public colIntersectZDTF As New Collection
	Public colIntersectJSJTF As New Collection
	Public colIntersectJCLTF As New Collection
       Public colIntersectTXJCTF As New Collection   '土方贴膜
       Public colIntersectKJZTF As New Collection
       Public colIntersectQZTF As New Collection
       Public colIntersectGirderTF As New Collection
       Public colIntersectLLTF As New Collection
       Public colIntersectTQTF As New Collection
       Public colIntersectXJBTF As New Collection
   End Class
