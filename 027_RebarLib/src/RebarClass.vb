' Provides Revit external commands that run rebar calculation on selected or project elements, and
' that reload rebar graphic parameter tables from XML configuration files. RebarClass.Execute and
' OneRebar share one pattern. They switch off RebarFunc.PubModule.IsWriteFile and raise
' RoomUpdater.m_bNewDreateForRoom, then build a CalParamManager and hand the elements to
' RebarCalcClass.SingleCalcByItem. Afterwards they restore both flags and clear the references
' held by Pro_gjResult and Pro_gjRevitResult. JCLYJClass and QXWLFJBJClass first empty their
' target tables and then insert one row per XML node. Each primary key is taken as the current
' maximum plus one just before its insert, so the inserts must run one at a time against the same
' database.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.OleDb.OleDbConnection
Imports System.Data.OleDb.OleDbCommand
Imports System.Data.OleDb.OleDbDataAdapter
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Point2d = System.Drawing.Point
Imports Point3d = Autodesk.Revit.DB.XYZ
Imports SystemDouble = System.Double
Imports Autodesk.Revit.ApplicationServices
Imports RebarFunc
Imports System.IO
Imports System.Windows.Forms
Imports GraphicsMathLib
Imports RevitGeometryLib.GeometryGraphy
Imports TransactionManager = Autodesk.Revit.DB.TransactionManager
Imports RebarFunc.PubModule
Imports NewUserControlProject
Imports LockClass
Imports RevitLib
Imports BaseControlLib.ControlHelper
Imports SqlDbOperating.SqlPublicModule

<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
    <JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class RebarClass
    Implements IExternalCommand
    ''' <summary>
    ''' Shared for the whole session, so once the user ticks the dialog's checkbox the tip stays
    ''' hidden for later runs of this command.
    ''' </summary>
    Private Shared TipIsShow As Boolean = True


    ''' <summary>
    ''' The order matters: command data is initialised first, file writing is switched off and the
    ''' property collection is reset before any check, selection or calculation happens.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        RebarFunc.PubModule.InitRebarFuncCommandData(commandData)
        RebarFunc.PubModule.IsWriteFile = False
        ' A new collection is made on each run so properties gathered by an earlier run are not
        ' carried into this one.
        RebarDbClass.InsEleProperCol = New Collection()
        Dim CalcFlag As Boolean = False
        ' A result of 2 runs the calculation with CalcFlag True and may show the tip dialog. A
        ' result of 3 ends the command with Succeeded and calculates nothing. Any other value
        ' calculates with CalcFlag False.
        Select Case WELSAVIOLockClass.CaclGJCheckDog()
            Case 2
                CalcFlag = True
                Dim tmDf As New OverTimeTipWPF
                If TipIsShow Then
                    tmDf.ShowDialog()
                End If
                ' The checkbox is read even when the dialog was not shown, in which case it holds
                ' the state of a newly created dialog.
                If tmDf.cbIsShow.IsChecked.GetValueOrDefault() Then TipIsShow = False

            Case 3
                Return Autodesk.Revit.UI.Result.Succeeded
        End Select
        Dim m_app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim m_doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document

        ' With no selection the user gets an information message and the command ends as Succeeded
        ' without touching the model.
        Dim eleLst As List(Of Element) = RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        If eleLst Is Nothing OrElse eleLst.Count = 0 Then
            System.Windows.MessageBox.Show("未选择三维对象，请您首先选择三维对象再执行操作！", "提示", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
            Return Autodesk.Revit.UI.Result.Succeeded
        End If
        ' The Finally block restores IsWriteFile and the room flag even when the calculation
        ' throws or the family-document check returns early. There is no Catch here, so exceptions
        ' still reach Revit.
        Try
        RoomUpdater.m_bNewDreateForRoom = True
        If m_doc.IsFamilyDocument Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        ' Takes the document held by RebarFunc.PubModule, not the local m_doc read above.
        Func.PubModule.doc = RebarFunc.PubModule.m_doc

        Dim CalParamMag As CalParamManager = CalParamManager.Create(RebarFunc.PubModule.m_doc)
        ' Without rebar parameters in the document there is nothing to calculate, so the command
        ' still reports Succeeded.
        If CalParamMag.RvtRebarParam Is Nothing Then Return Autodesk.Revit.UI.Result.Succeeded
        Dim RebarManag As New RebarCalcClass(CalParamMag)
        ' Here the second and third arguments are CalcFlag and True, whereas OneRebar passes False
        ' and False.
        RebarManag.SingleCalcByItem(eleLst, CalcFlag, True)

        Finally
            RebarFunc.PubModule.IsWriteFile = True
            RoomUpdater.m_bNewDreateForRoom = False
        End Try
        ' Drops the calculation object and element references kept by the result holders, so they
        ' do not outlive this run.
        If Pro_gjResult IsNot Nothing Then
            Pro_gjResult.dialog.mCalBase = Nothing
        End If
        If Pro_gjRevitResult IsNot Nothing Then
            Pro_gjRevitResult.InsElm = Nothing
        End If
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' Returns the column's geometry as it is without its void cuts, or Nothing for an invalid
    ''' element or one whose G_SLZJL value is neither of the two column type names. It works in two
    ''' transactions: the first removes the cuts, the solids are cloned, and the second adds the
    ''' same cuts back.
    ''' </summary>
    Public Shared Function GetPillarOriSolid(ByVal m_doc As Document, ByVal ele As Autodesk.Revit.DB.Element) As Solid()
        If Not ele.IsValidObject Then Return Nothing

        Dim str_pillarType As String = RevitDBOClass.GetPropertyValue(ele, "G_SLZJL", m_doc)
        If str_pillarType = "框架柱" OrElse str_pillarType = "结构柱" Then
            Dim tmp_solids As Solid() = GetSolids(ele)
            Dim ids As List(Of ElementId) = Nothing
            Dim tran As New Transaction(m_doc, "事务_暂时去掉柱子里面的剪切构件GJLR--张")

            Try
                tran.Start()
                ' The ids returned here are the cuts that were removed, and they are passed back
                ' at the second transaction so exactly those cuts are restored.
                ids = GraphicsProcessingClass.RemoveInstanceVoidCut(m_doc, ele)
            Catch ex As Exception
            Finally
                tran.Commit()
            End Try
            Dim solids As New List(Of Solid)
            Dim pillarSolids As Solid() = GetSolids(ele)
            For Each tmp_pillar As Solid In pillarSolids
                ' Cloning gives solids that keep the uncut shape after the element regains its
                ' cuts below.
                solids.Add(SolidUtils.Clone(tmp_pillar))
            Next
            tran = New Transaction(m_doc, "事务8_重新加进去梁里面的剪切构件GJLR--张")
            Try
                tran.Start()
                GraphicsProcessingClass.AddInstanceVoidCut(m_doc, ele, ids)
            Catch ex As Exception
            Finally
                tran.Commit()
            End Try
            Return solids.ToArray()
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Writes integer millimetre values, given as strings, to named element parameters in Revit's
    ''' internal feet. For example "500" becomes 500 × (1/304.8) ≈ 1.6404. Entries for missing or
    ''' invalid elements are skipped.
    ''' </summary>
    Public Shared Sub SetEachParagraph(temprebarDic As Dictionary(Of Element, Dictionary(Of String, String)))
        If temprebarDic Is Nothing OrElse temprebarDic.Count = 0 Then Exit Sub

        Dim num As Double = 1 / 304.8

        For Each elekv As KeyValuePair(Of Element, Dictionary(Of String, String)) In temprebarDic
            If elekv.Key Is Nothing OrElse Not elekv.Key.IsValidObject Then Continue For
            For Each parakv As KeyValuePair(Of String, String) In elekv.Value
                ' Zero or negative values leave the parameter unchanged. A non-numeric string
                ' makes CInt throw.
                If Not CInt(parakv.Value) > 0 Then Continue For
                RevitVersionClass.GetElemParameter(elekv.Key, parakv.Key).Set(CInt(parakv.Value) * num)
            Next
        Next
        ' The dictionary is emptied after writing, so a second call with the same object writes
        ' nothing.
        temprebarDic.Clear()
    End Sub

    ''' <summary>
    ''' Deletes from the document held by RebarFunc.PubModule. An empty list is skipped, but a
    ''' Nothing list would throw.
    ''' </summary>
    Public Sub ExceptionConditionDeleteRebar(reBarIds As List(Of ElementId))
        If reBarIds.Count > 0 Then
            RebarFunc.PubModule.m_doc.Delete(reBarIds)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same calculation as RebarClass.Execute for a given element list, but without the
    ''' check, tip dialog or selection. Exceptions are swallowed, and the flags and result
    ''' references are still reset in Finally.
    ''' </summary>
    Public Sub OneRebar(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, eleList As List(Of Element), commandData As ExternalCommandData)
        Try
            If doc.IsFamilyDocument Then
                Return
            End If
            Func.PubModule.doc = doc
            RebarFunc.PubModule.IsWriteFile = False
            RoomUpdater.m_bNewDreateForRoom = True
            Dim CalParamMag As CalParamManager = CalParamManager.Create(RebarFunc.PubModule.m_doc)
            If CalParamMag.RvtRebarParam Is Nothing Then Return 'CalParamMag可能会报错！！！！
            Dim RebarManag As New RebarCalcClass(CalParamMag)
            RebarManag.SingleCalcByItem(eleList, False, False)
        Catch ex As Exception
        Finally
            RebarFunc.PubModule.IsWriteFile = True
            RoomUpdater.m_bNewDreateForRoom = False
            ' The result references are cleared here too, inside Finally, so they are released
            ' even when the calculation fails.
            If Pro_gjResult IsNot Nothing Then
                Pro_gjResult.dialog.mCalBase = Nothing
            End If
            If Pro_gjRevitResult IsNot Nothing Then
                Pro_gjRevitResult.InsElm = Nothing
            End If
        End Try
    End Sub

End Class


<Autodesk.Revit.Attributes.TransactionAttribute(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
   <Autodesk.Revit.Attributes.RegenerationAttribute(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
   <Autodesk.Revit.Attributes.JournalingAttribute(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
   Public Class RebarProjectCalcClass
    Implements IExternalCommand

    ''' <summary>
    ''' This TipIsShow is kept separately from RebarClass's field, so hiding the tip in one command
    ''' does not hide it in the other.
    ''' </summary>
    Private Shared TipIsShow As Boolean = True

    ''' <summary>
    ''' Uses the same check values as RebarClass (2 sets CalcFlag and may show the tip, 3 ends).
    ''' Instead of calculating directly, it opens the CalcComponent form with the flag.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        RebarFunc.PubModule.InitRebarFuncCommandData(commandData)
        Dim CalcFlag As Boolean = False
        Select Case WELSAVIOLockClass.CaclGJCheckDog()
            Case 2
                CalcFlag = True
                Dim tmDf As New OverTimeTipWPF
                If TipIsShow Then
                    tmDf.ShowDialog()
                End If
                If tmDf.cbIsShow.IsChecked.GetValueOrDefault() Then TipIsShow = False
            Case 3
                Return Autodesk.Revit.UI.Result.Succeeded
        End Select
        Dim m_app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim m_doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document
        Dim rebarCatm As CalcComponent = New CalcComponent() '弹出窗体
        ' The form is placed on the current screen before ShowForm is called.
        FormTool.SetFormCurrentScreen(rebarCatm)
        rebarCatm.ShowForm(CalcFlag)
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
'''' <summary>
'从平台发布的地方调用RebarGJAdd()方法执行
'''' </summary>
'''' <remarks></remarks>
<Autodesk.Revit.Attributes.TransactionAttribute(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.RegenerationAttribute(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
 <Autodesk.Revit.Attributes.JournalingAttribute(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class JCLYJClass
    Implements IExternalCommand
    ''' <summary>
    ''' Created on first use by either loader method and then reused for every later XML load.
    ''' </summary>
    Shared docConfig As ProjectXmlAndImge.docConfigLib


    ''' <summary>
    ''' 这个函数从中国结构平台发布的地方调用，完成模型参数导入的操作
    ''' </summary>
    ''' <param name="g_db"></param>
    ''' <remarks></remarks>
    Public Shared Sub RebarGJAdd(ByVal g_db As SqlDB.DbClass)
        If docConfig Is Nothing Then
            docConfig = New ProjectXmlAndImge.docConfigLib
        End If
        ' Reads DefaultConfig.xml from the folder of this assembly, whereas RebarGJAdd1 uses the
        ' application startup folder.
        Dim path As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Add_DG_Raber(g_db, path)
    End Sub

    ''' <summary>
    ''' 此函数完成模型参数添加的操作 
    ''' </summary>
    ''' <param name="g_db"></param>
    ''' <remarks></remarks>
    Public Shared Sub Add_DG_Raber(ByVal g_db As SqlDB.DbClass, path As String)
        If docConfig Is Nothing Then
            docConfig = New ProjectXmlAndImge.docConfigLib
        End If
        Dim xml_file As String = path + "\DefaultConfig.xml"
        ' Both tables are emptied before the XML is read, so a file that fails to load leaves them
        ' empty.
        Dim SQL_String As String = "delete from gj_dg_graphy_param"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(SQL_String)
        SQL_String = "delete from gj_dg_graphy_prompt_param"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(SQL_String)
        Dim xmldoc As Xml.XmlDocument = docConfig.loadXml(xml_file)
        If xmldoc Is Nothing Then Exit Sub
        Dim xmlel As Xml.XmlElement = xmldoc.DocumentElement
        ' The XML is nested as rebar → gj_group → gj_root. Each gj_group adds one
        ' gj_dg_graphy_param row, filled from its parent rebar element's attributes. Each gj_root
        ' under that group adds one prompt row linked by GJ_ID_Value.
        Dim xmlltt As Xml.XmlNodeList = xmlel.GetElementsByTagName("rebar")
        For p As Integer = 0 To xmlltt.Count - 1
            Dim xmllel As Xml.XmlElement = xmlltt.Item(p)
            Dim xmlltg As Xml.XmlNodeList = xmllel.GetElementsByTagName("gj_group")
            For q As Integer = 0 To xmlltg.Count - 1
                Dim xmlheadel As Xml.XmlElement = xmlltg.Item(q)
                Dim xmlltr As Xml.XmlNodeList = xmlheadel.GetElementsByTagName("gj_root")
                ' If the table's highest key is 7, this row gets 8. An empty table gives 1.
                Dim GJ_ID_Value As Integer = GetNextGj_dg_graphy_paramId("gj_dg_graphy_param", g_db)
                ' Normalises type_id through an integer, so "05" is stored as "5". A non-numeric
                ' attribute makes CInt throw.
                Dim value As String = CInt(xmllel.GetAttribute("type_id")).ToString
                Dim gj_type_name As String = xmllel.GetAttribute("type_name")
                Dim Gj_1_id As String = xmllel.GetAttribute("id")
                Dim Gj_1_ref_Name As String = xmllel.GetAttribute("name")
                SQL_String = "insert into gj_dg_graphy_param(dg_graphy_param_id,type_id,type_name,check_flag,gj_param_1_id,gj_param_1_ref_name,gj_no) values(@gj_dg_graphy_param_id,@type_id,@type_name,@check_flag,@gj_param_1_id,@gj_param_1_ref_name,@gj_no)"
                g_db.SqlParameters.Clear()
                ' Parameters are added in the same order as the @ placeholders in the insert
                ' statement, with check_flag fixed at "0" and gj_no empty.
                g_db.SqlParameters.Add(GJ_ID_Value)
                g_db.SqlParameters.Add(value)
                g_db.SqlParameters.Add(gj_type_name)
                g_db.SqlParameters.Add("0")
                g_db.SqlParameters.Add(Gj_1_id)
                g_db.SqlParameters.Add(Gj_1_ref_Name)
                g_db.SqlParameters.Add("")
                g_db.ExecSQLPara(SQL_String)
                For r As Integer = 0 To xmlltr.Count - 1
                    Dim gjodel As Xml.XmlElement = xmlltr.Item(r)
                    Dim gj_2_id As String = gjodel.GetAttribute("id")
                    Dim gj_2_ref_Name As String = gjodel.GetAttribute("name")
                    Dim type_id As String = gjodel.GetAttribute("type_id")
                    Dim gj_value As String = gjodel.GetAttribute("value")
                    SQL_String = "insert into gj_dg_graphy_prompt_param(gj_prompt_param_id,gj_dg_graphy_param_id,gj_param_2_id,gj_param_2_ref_name,gj_param_2_value,type_id) values(@gj_prompt_param_id,@gj_dg_graphy_param_id,@gj_param_2_id,@gj_param_2_ref_name,@gj_param_2_value,@type_id)"
                    ' Computed per gj_root after the previous insert, so consecutive prompt rows
                    ' get consecutive keys.
                    Dim GJ_Prompt_Id_Value As Integer = GetNextGj_dg_graphy_paramId("gj_dg_graphy_prompt_param", g_db)
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(GJ_Prompt_Id_Value)
                    g_db.SqlParameters.Add(GJ_ID_Value)
                    g_db.SqlParameters.Add(gj_2_id)
                    g_db.SqlParameters.Add(gj_2_ref_Name)
                    g_db.SqlParameters.Add(gj_value)
                    g_db.SqlParameters.Add(type_id)
                    g_db.ExecSQLPara(SQL_String)
                Next

            Next
        Next

    End Sub

    Public Shared Sub RebarGJAdd1()
        Dim g_db As New SqlDB.DbClass
        ' Logs in using the connection settings in Gjconnection.xml before loading the
        ' configuration.
        g_db.DbLogin("Gjconnection.xml", "gj_connectionString")
        Dim T As String = System.Windows.Forms.Application.StartupPath
        Add_DG_Raber(g_db, System.Windows.Forms.Application.StartupPath)
    End Sub

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        RebarFunc.PubModule.InitRebarFuncCommandData(commandData)
        ' Reloads the parameter tables through a newly logged-in connection rather than one passed
        ' in by a caller.
        RebarGJAdd1()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' 这个函数临时添加，表明下一个gj_dg_graphy_param的主键值
    ''' </summary>
    ''' <param name="tabelName"></param>
    ''' <param name="g_db"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetNextGj_dg_graphy_paramId(ByVal tabelName As String, ByVal g_db As SqlDB.DbClass) As Integer
        Dim GJ_Value As DataSet = Nothing
        Dim StrSQL As String = ""
        ' The key column depends on the table name. Any name other than gj_dg_graphy_prompt_param
        ' reads dg_graphy_param_id.
        StrSQL = "select max(" + If(tabelName = "gj_dg_graphy_prompt_param", "gj_prompt_param_id", "dg_graphy_param_id") + ") from " + tabelName
        g_db.SqlParameters.Clear()
        ' A failed query gives 0, a NULL maximum (empty table) gives 1, and otherwise the result
        ' is the maximum plus one.
        If g_db.QueryInterfacePara(StrSQL, GJ_Value) = False Then
            Return 0
        Else
            If Convert.IsDBNull(GJ_Value.Tables(0).Rows(0).Item(0)) Then
                Return 1
            End If
            Dim gjId As Integer = CInt(GJ_Value.Tables(0).Rows(0).Item(0)) + 1
            Return gjId
        End If
    End Function
End Class


  <Autodesk.Revit.Attributes.JournalingAttribute(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
  <Autodesk.Revit.Attributes.TransactionAttribute(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
   <Autodesk.Revit.Attributes.RegenerationAttribute(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
Public Class QXWLFJBJClass
    Implements IExternalCommand

    Shared docConfig As ProjectXmlAndImge.docConfigLib


    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        ' The check runs before command data is initialised, and a failure returns Failed instead
        ' of Succeeded.
        If Not WELSAVIOLockClass.GJCheckDog() Then Return Autodesk.Revit.UI.Result.Failed
        RebarFunc.PubModule.InitRebarFuncCommandData(commandData)

        ' Uses the shared g_db connection. Both lt tables are emptied before the XML is read.
        Dim SQL_String As String = "delete from gj_lt_graphy_param"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(SQL_String)
        SQL_String = "delete from gj_lt_graphy_prompt_param"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(SQL_String)

        If docConfig Is Nothing Then
            docConfig = New ProjectXmlAndImge.docConfigLib
        End If
        ' The file is read from the calculation document's system path.
        Dim xml_file As String = RebarEngine.PubModule.CalDoc.SysPath + "\QXJCXmlSet.xml"
        Dim xmldoc As Xml.XmlDocument = docConfig.loadXml(xml_file)
        If xmldoc Is Nothing Then Return Autodesk.Revit.UI.Result.Succeeded
        Dim xmlel As Xml.XmlElement = xmldoc.DocumentElement
        Dim xmlltt As Xml.XmlNodeList = xmlel.GetElementsByTagName("rebar")
        For p As Integer = 0 To xmlltt.Count - 1
            Dim xmllel As Xml.XmlElement = xmlltt.Item(p)
            Dim xmlltg As Xml.XmlNodeList = xmllel.GetElementsByTagName("gj_group")
            For q As Integer = 0 To xmlltg.Count - 1
                Dim xmlheadel As Xml.XmlElement = xmlltg.Item(q)
                Dim xmlltr As Xml.XmlNodeList = xmlheadel.GetElementsByTagName("gj_root")
                ' Adds one row per gj_root, combining the root's own attributes, the gj_no of its
                ' group and the type_name of its parent rebar element.
                For m As Integer = 0 To xmlltr.Count - 1
                    Dim xmlxmlPrompt As Xml.XmlElement = xmlltr.Item(m)
                    Dim Gj_1_id As String = xmlxmlPrompt.GetAttribute("id")
                    Dim Gj_1_ref_Name As String = xmlxmlPrompt.GetAttribute("name")
                    Dim Gj_2_ref_Name As String = xmlxmlPrompt.GetAttribute("ref_name")
                    Dim value As String = xmlxmlPrompt.GetAttribute("type_id")
                    Dim Gj_1_value As String = xmlxmlPrompt.GetAttribute("value")
                    Dim gj_no As String = xmlheadel.GetAttribute("gj_no")
                    SQL_String = "insert into gj_lt_graphy_param(lt_graphy_param_id,type_id,type_name,check_flag,lt_gj_param_1_id," &
                      "lt_gj_param_1_ref_name,lt_gj_param_1_value,lt_gj_param_2_ref_name,lt_gj_no) values(@lt_graphy_param_id,@type_id," &
                      "@type_name,@check_flag,@lt_gj_param_1_id,@lt_gj_param_1_ref_name,@lt_gj_param_1_value,@lt_gj_param_2_ref_name,@lt_gj_no)"
                    ' The key is read just before each insert, so every row takes the current
                    ' maximum plus one.
                    Dim GJ_ID_Value As Integer = GetNextGj_lt_graphy_paramId(g_db)
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(GJ_ID_Value)
                    g_db.SqlParameters.Add(value)
                    g_db.SqlParameters.Add(xmllel.GetAttribute("type_name"))
                    g_db.SqlParameters.Add("0")
                    g_db.SqlParameters.Add(Gj_1_id)
                    g_db.SqlParameters.Add(Gj_1_ref_Name)
                    g_db.SqlParameters.Add(Gj_1_value)
                    g_db.SqlParameters.Add(Gj_2_ref_Name)
                    g_db.SqlParameters.Add(gj_no)
                    g_db.ExecSQLPara(SQL_String)
                Next
            Next
        Next
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' 这个函数临时添加，表明下一个gj_lt_graphy_param的主键值
    ''' </summary>
    ''' <param name="g_db"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNextGj_lt_graphy_paramId(ByVal g_db As SqlDB.DbClass) As Integer
        Dim GJ_Value As DataSet = Nothing
        Dim StrSQL As String = ""
        ' Follows the same rule as the other key helper: 0 if the query fails, 1 for an empty
        ' table, otherwise the maximum plus one.
        StrSQL = "select max(lt_graphy_param_id) from gj_lt_graphy_param"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(StrSQL, GJ_Value) = False Then
            Return 0
        Else
            If Convert.IsDBNull(GJ_Value.Tables(0).Rows(0).Item(0)) Then
                Return 1
            End If
            Dim gjId As Integer = CInt(GJ_Value.Tables(0).Rows(0).Item(0)) + 1
            Return gjId
        End If
    End Function

End Class
