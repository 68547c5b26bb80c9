' Sets up the rebar calculation environment for a project database and provides fixed test data.
' InitRebarProject copies a default database into place if needed, logs in, and starts the math,
' SQL and regex libraries. It then hands a TestDocument to InitRebarEngine. Every calculation
' override throws NotImplementedException, so only the setup path and the static test element
' built by GetTestCalBase and GetTestSolid are usable.
Imports RebarEngine
Imports RebarEngine.Calculate
Imports CXSolidClass
Imports CadLib

Public Class TestDocument
    Inherits CalculateDocumentBase

    ''' <summary>
    ''' Returns False only when the expected .cxt file is missing after the copy step; other
    ''' failures, such as a failed copy, surface as exceptions.
    ''' </summary>
    Public Shared Function InitRebarProject(dbFileName As String) As Boolean
        '初始化平法分析
        '初始化工程文件信息ProjectFileInfo
        '设置执行目录为主程序集运行目录
        Dim AppDirectory = System.IO.Path.GetDirectoryName(GetType(TestDocument).Assembly.Location) & "\"
        ' The trailing backslash lets the path be joined directly with file names below.
        Dim PrjPath = System.IO.Path.GetDirectoryName(dbFileName) & "\"
        Dim PrjName = System.IO.Path.GetFileNameWithoutExtension(dbFileName)
        '若数据库文件不存在则先创建一个默认的
        If (Not System.IO.File.Exists(dbFileName)) Then
            If Not System.IO.Directory.Exists(PrjPath) Then
                System.IO.Directory.CreateDirectory(PrjPath)
            End If
            ' A missing database is created from the template under the program's Data\Default
            ' folder, after creating the project folder if needed.
            System.IO.File.Copy(AppDirectory & "Data\Default\MainDB.cxt", dbFileName)
        End If
        '确认对应的cxt数据文件已经存在于工程目录中

        Dim DbFielName = PrjPath & PrjName & ".cxt"
        If Not System.IO.File.Exists(DbFielName) Then
            MsgBox(DbFielName & "路劲不存在")
            Return False
        End If

        '数据库登陆
        Dim db As New SqlDB.DbClass
        db.DbLogin(DbFielName, "<database-password>")

        Dim math As New GraphicsMathLib.Init
        Dim SysDir = AppDirectory & "Data\Default\"

        '初始化手工算量入口函数
        Dim sql As New SqlDbOperating.InitClass()
        sql.Init(db)


        Dim regex As New RegexLib.Init
        regex.Init(AppDirectory)

        ' ProjectFileInfo is built from the original dbFileName, not from the .cxt path used for
        ' the login.
        InitRebarEngine(New TestDocument(ProjectFileInfo.Create(AppDirectory, dbFileName)))

        Return True

    End Function

    Public Sub New(pPrjFileInfo As ProjectFileInfo)
        MyBase.New(pPrjFileInfo)
    End Sub

    ''' <summary>
    ''' This and the overrides below throw NotImplementedException, so any engine path that calls
    ''' them fails at runtime.
    ''' </summary>
    Public Overrides Function CreateCalBaseType(objId As Integer, Optional levelId As Integer = -1) As Calculate.CalBaseType
        Throw New NotImplementedException
    End Function

    Public Overrides Function GetCalLevelByElmentId(objId As Integer) As CalLevel
        Throw New NotImplementedException
    End Function

    Public Overrides Function GetLimbObjByEle(ele As Calculate.CalBase) As CadLib.GraphicsBlock
        Throw New NotImplementedException
    End Function

    Public Overrides Function GetIssPro(symbol As Calculate.CalBase, pubid As Integer, className As String) As Boolean
        Throw New NotImplementedException
    End Function

    Protected Overrides Function GetCalLevelManager() As CalLevelManager
        Throw New NotImplementedException
    End Function
    Protected Overrides Function OnCreateCalBase(obj As Integer, isFunction As Boolean) As Calculate.CalBase
        Throw New NotImplementedException
    End Function
    Protected Overrides Function OnCreateCalBeam(griderObj As Integer, Optional isTs As Boolean = False) As Calculate.CalBeam
        Throw New NotImplementedException
    End Function

    Protected Overrides Function OnCreateCptCalBase(obj As Calculate.CalBase, className As String) As CptCalBase
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' Builds a fixed test element with id 500000, on level "第一层", named "KZ1" with class "框架柱". It
    ''' has two properties (seismic grade and concrete strength) and the extruded solid from
    ''' GetTestSolid.
    ''' </summary>
    Public Shared Function GetTestCalBase() As Calculate.CalBase
        Dim objCalBase = New Calculate.CalOther
        objCalBase.Id = 500000
        objCalBase.Level = New CalLevel(1, "第一层", 1, 0)
        objCalBase.Name = "KZ1"
        objCalBase.ClassName = "框架柱"
        Dim PROP_ARRAY = New DataStructureLib.PropertyItemDataArray()
        PROP_ARRAY.Add("kzdj", "一级抗震", 1, False)
        PROP_ARRAY.Add("砼强度", "C20", 1, False)

        objCalBase.ProperPro = PROP_ARRAY
        GetTestSolid(objCalBase)
        Return objCalBase
    End Function

    Private Shared Sub GetTestSolid(ByRef pCalbase As Calculate.CalBase)
        ' Closed outline of 13 points whose last point repeats the first. It is a 1000 by 1000
        ' square with a 5 by 5 step near the lower left and a 500-wide, 250-deep recess cut into
        ' the top edge between x 250 and 750.
        Dim arcMid = New CxXYZ() {New CxXYZ(0, 0, 0),
                                  New CxXYZ(5, 0, 0),
                                  New CxXYZ(5, 5, 0),
                                  New CxXYZ(10, 5, 0),
                                  New CxXYZ(10, 0, 0),
                                  New CxXYZ(1000, 0, 0),
                                  New CxXYZ(1000, 1000, 0),
                                  New CxXYZ(750, 1000, 0),
                                  New CxXYZ(750, 750, 0),
                                  New CxXYZ(250, 750, 0),
                                  New CxXYZ(250, 1000, 0),
                                  New CxXYZ(0, 1000, 0),
                                  New CxXYZ(0, 0, 0)}
        Dim outCurves = New List(Of CxCurve)
        ' Every point is shifted 1,000,000 along X, so the solid sits far from the origin.
        Dim offset = New CxXYZ(1000000, 0, 0)
        ' The loop joins each point to the next: 13 points give 12 lines, and because the last
        ' point equals the first, the loop is closed.
        For i = 0 To arcMid.Length - 2
            Dim start = arcMid(i) + offset
            Dim endpt = arcMid(i + 1) + offset
            outCurves.Add(New CxLine(start, endpt))
        Next
        Dim pFace = CxPlanarFace.Create(outCurves, Nothing, Nothing)
        ' The face is extruded 10000 along +Z.
        Dim dir = CxXYZ.BasisZ * 10000
        Dim mySolid = CxSolid.CreateByFaceAndDirect(pFace, dir)
        ' The one solid is passed both as the array and as the second argument.
        pCalbase.SetSolid(New CxSolid() {mySolid}, mySolid)
    End Sub


End Class
