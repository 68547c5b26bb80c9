''' <summary>
''' Holds named groups of intersection and difference results as Visual Basic Collections, split
''' across two classes with nearly the same fields, FoundationInterElem and FSInterElem. Each
''' field's initializer builds an empty Collection when the object is created, so every instance
''' starts with its own non-Nothing collections. Entries are untyped Object values, read by 1-based
''' index or by key. Neither class fills, pairs or clears them.
''' </summary>
Public Class FoundationInterElem

	'柱子正常与承台回归交差，毛尖筋与承台碰撞，所以承台与柱碰撞扣除，毛尖筋物理碰撞扣除

	''基础柱承台相关////////////////////
	''基础柱子片段并集信息
	Public colInterZJ As New Collection
	''柱子与承台相交的集合
	Public colInterMtj As New Collection
	''' <summary>
	''' This is kept apart from colInterMtj, so adding an entry to the intersection set leaves this
	''' difference set unchanged.
	''' </summary>
	Public colDiffMtj As New Collection
	''基础柱边跟承台楼板边线相交集合
	Public colInterSlabEdge As New Collection
	''柱子与垫层的相交以及差集
	Public colInterDLJC As New Collection
	Public colDiffDLJC As New Collection
	''codeD00005005柱边跟砖胎膜相交
	Public colInterZD As New Collection
	Public colDiffZD As New Collection
	''柱子跟斜坡道相交的区域
	Public colInterDBHJD As New Collection
	''codeD00005004柱边跟集水坑相交
	Public colInterPole As New Collection
	''codeD00005007跟集土坑  跟基础梁的差集  基础梁跟集土坑的交集
	Public colInterJSJ As New Collection
	Public colDiffJSJ As New Collection
	''codeD00005006 基础梁  跟集土坑  独立基础代码
	Public colInterJCL As New Collection
	Public colDiffJCL As New Collection
	''geniusDC  基础柱土方贴膜相交
	Public colInterTXJC As New Collection
	Public colDiffTXJC As New Collection
	''GeniusPostDC2codeD00005008基础混凝土垫块上放尺寸相交的的差集-在做基础柱，即基础跟垫块放尺寸相交，垫块放尺寸
	Public colInterDC1 As New Collection
	''GeniusPostDC2codeD00005008基础混凝土垫块上放尺寸的相交的差集2-----为了后期做内放垫块而扫描的
	Public colInterDC2 As New Collection
	''codeD00005008基础零星垫层，跟基础的差集
	Public colDiffDC As New Collection
	''GeniusPostZM2codeD00005009基础混凝土垫块上放尺寸相交的的差集-在做基础柱，即基础跟垫块放尺寸相交，垫块放尺寸
	Public colInterZM1 As New Collection

	''GeniusPostZM2codeD00005009基础混凝土垫块上放尺寸的相交的差集2-----为了后期做内放垫块而扫描的
	Public colInterZM2 As New Collection
	''栋高相交柱，独立基础下斜坡道相交
	Public colInterDG As New Collection
	''放坡的相交的集合
	Public colInterFS As New Collection
	''扣减构造柱的相交的集合
	Public colInterKJZ As New Collection
	Public colInterQZ As New Collection
	'***添加-过梁-垫块-一次根部筋***
	Public colInterGirder As New Collection
	''' <summary>
	''' LL, TQ and XJB, like Girder, have only an intersection collection, with no Diff counterpart.
	''' </summary>
	Public colInterLL As New Collection
	Public colInterTQ As New Collection
	Public colInterXJB As New Collection
End Class

   ''基础放坡中使用到的相交集合信息
   Public Class FSInterElem
       ''柱子正常与承台回归交差，毛尖筋与承台碰撞，所以承台与柱碰撞扣除，毛尖筋物理碰撞扣除

       ''基础柱承台相关////////////////////
       ''基础柱子片段并集信息
       Public colInterZJ As New Collection
       ''柱子与承台相交的集合
       Public colInterMtj As New Collection
       ''' <summary>
       ''' FSInterElem has no colInterDBHJD. Instead of the numbered DC1, DC2, ZM1 and ZM2 fields,
       ''' it keeps one colInterDC/colDiffDC pair and one colInterZM/colDiffZM pair, so copying
       ''' between the two classes needs those fields mapped by hand.
       ''' </summary>
       Public colDiffMtj As New Collection
       ''基础柱边跟承台楼板边线相交集合
       Public colInterSlabEdge As New Collection
       ''柱子与垫层的相交以及差集
       Public colInterDLJC As New Collection
       Public colDiffDLJC As New Collection
       ''codeD00005005柱边跟砖胎膜相交
       Public colInterZD As New Collection
       Public colDiffZD As New Collection
       ''codeD00005004柱边跟集水坑相交
       Public colInterPole As New Collection
       ''codeD00005007跟集土坑  跟基础梁的差集  基础梁跟集土坑的交集
       Public colInterJSJ As New Collection
       Public colDiffJSJ As New Collection
       ''codeD00005006 基础梁  跟集土坑  独立基础代码
       Public colInterJCL As New Collection
       Public colDiffJCL As New Collection
       ''geniusDC  基础柱土方贴膜相交
       Public colInterTXJC As New Collection
       Public colDiffTXJC As New Collection
       ''GeniusPostDC2codeD00005008基础混凝土垫块上放尺寸相交的的差集-在做基础柱，即基础跟垫块放尺寸相交，垫块放尺寸
       Public colInterDC As New Collection
       Public colDiffDC As New Collection
       ''GeniusPostZM2codeD00005009基础混凝土垫块上放尺寸相交的的差集-在做基础柱，即基础跟垫块放尺寸相交，垫块放尺寸
       Public colInterZM As New Collection
       ''' <summary>
       ''' colDiffZM has no counterpart in FoundationInterElem, which keeps only ZM intersections,
       ''' in colInterZM1 and colInterZM2.
       ''' </summary>
       Public colDiffZM As New Collection
       ''栋高相交柱，独立基础下斜坡道相交
       Public colInterDG As New Collection
       ''放坡的相交的集合
       Public colInterFS As New Collection
       ''扣减构造柱的相交的集合
       Public colInterKJZ As New Collection
       Public colInterQZ As New Collection
       '***添加-过梁-垫块-一次根部筋***
       Public colInterGirder As New Collection
       Public colInterLL As New Collection
       Public colInterTQ As New Collection
       Public colInterXJB As New Collection
   End Class
