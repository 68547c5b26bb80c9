' Revit external commands for the rebar tools, plus a routine that reloads rebar configuration
' tables from XML into a database. Most commands follow the same order: they return Failed when
' GJCheckDog is False, log a line, and call InitRebarFuncCommandData with the command data. They
' then check the model (floors, view type, existing elements) and open a WinForms window centred
' by SetFormCurrentScreen. Modeless windows are owned by the window behind pub_handle, and a
' per-form static flag or shared field stops duplicates. NodeRebarClass also writes to two fixed
' configuration tables and one table per XML entry, drawing each new id from a max-plus-one query.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports RDS = Autodesk.Revit.DB.Structure

Imports RevitLib
Imports RevitLib.RevitDBOClass
Imports NewUserControlProject
Imports RebarFunc
Imports FuncIxreVik.PubModule
Imports Func.MathClass
Imports Func.LogTextClass
Imports RevitGeometryLib
Imports GeometryClass
Imports RebarLib


Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Environment
Imports System.Windows.Forms
Imports SqlDB
Imports MathematicsLib
Imports DataStructureLib
Imports Func
Imports System.Xml
Imports ProjectXmlAndImge

<Transaction(TransactionMode.Manual), Journaling(JournalingMode.UsingCommandData), Regeneration(RegenerationOption.Manual)>
 Public Class NodeRebarClass
     Implements Autodesk.Revit.UI.IExternalCommand
     Public out_gb As New DbClass
     Public print_gb As New DbClass
     ''' <summary>
     ''' Created on the first call to Add_DG_Raber and reused for later XML loads on the same
     ''' command object.
     ''' </summary>
     Private docConfig As docConfigLib


     ''' <summary>
     ''' Opens the modeless DevDGRebarFrm only when none is showing, so running the command again
     ''' does nothing but log. Succeeded is returned in both cases.
     ''' </summary>
     Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
         Dim function1 = LockClass.WELSAVIOLockClass.GJCheckDog
         If function1 = False Then
             Return Autodesk.Revit.UI.Result.Failed
         End If

         LogTextClass.WriteLogText("load manually insert point element inspect...")
         If DevDGRebarFrm.IsShow = False Then
             ' The shared rebar state must be set from commandData before the form is built,
             ' because the form relies on it.
             InitRebarFuncCommandData(commandData)
             Dim myForm = New DevDGRebarFrm
             BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(myForm)
             myForm.Show()
         End If

         Return Autodesk.Revit.UI.Result.Succeeded
     End Function

     ''' <summary>
     ''' Rebuilds the rebar configuration from a fixed XML file name appended to path, so path must
     ''' end with a separator. Both configuration tables are truncated first. If the XML fails to
     ''' load, the method returns with the tables left empty rather than keeping the old rows.
     ''' </summary>
     Public Sub Add_DG_Raber(ByVal g_db As DbClass, ByVal path As String)
         If docConfig Is Nothing Then
             docConfig = New docConfigLib
         End If
         Dim strPath As String = path & "雨篷.xml"
         Dim sql As String = "truncate table Gj_DG_Rebar_Attr"
         g_db.SqlParameters.Clear()
         g_db.ExecSQLPara(sql)
         sql = "truncate table Gj_DG_Rebar_graphy_param"
         g_db.SqlParameters.Clear()
         g_db.ExecSQLPara(sql)

         Dim ndoc As XmlDocument = docConfig.loadXml(strPath)
         If ndoc Is Nothing Then Return

         Dim xMl = ndoc.DocumentElement
         Dim liXp = xMl.GetElementsByTagName("ElementModel")

         ' Walks ElementModel, then Items, then Item. One Gj_DG_Rebar_Attr row is written per
         ' Items block, using the attributes of its parent ElementModel. Every Item under that
         ' block gets a parameter row that points back to that attribute id.
         For iNum2 = 0 To liXp.Count - 1
             Dim ele3 = CType(liXp.Item(iNum2), XmlElement)
             Dim items = ele3.GetElementsByTagName("Items")
             For iNum3 = 0 To items.Count - 1
                 Dim ele4 = CType(items.Item(iNum3), XmlElement)
                 Dim nodes = ele4.GetElementsByTagName("Item")
                 ' A fresh id comes from max(id)+1 before each insert, so each insert must be
                 ' visible to the database before the next id is read.
                 Dim g_dg_raber_id As Int32 = GetNextGj_dg_graphy_paramId("Gj_DG_Rebar_Attr", g_db)
                 ' The type attribute must parse as an integer, or CInt throws and stops the load
                 ' part-way through. For example "07" becomes "7", which then also forms part of
                 ' the table name below.
                 Dim gj_type = CInt(ele3.GetAttribute("type")).ToString
                 Dim gj_name = ele3.GetAttribute("name")
                 Dim gj_api_command = ele3.GetAttribute("api_command")
                 Dim gj_DG_type = ele3.GetAttribute("type_name") ''雨篷 阳台 等
                 Dim Size = ele3.GetAttribute("size")

                 sql = "insert into Gj_DG_Rebar_Attr(ID,    type,      api_command,     gj_name,    DG_size,size)" _
                     & " values(@cid, @ctype, @capi_command,@cgj_name,@cDG_size,@csize)"
                 g_db.SqlParameters.Clear()

                 ' Values are added in the same order as the placeholders in the statement above,
                 ' from @cid to @csize.
                 g_db.SqlParameters.Add(g_dg_raber_id)
                 g_db.SqlParameters.Add(gj_type)
                 g_db.SqlParameters.Add(gj_api_command)
                 g_db.SqlParameters.Add(gj_name)
                 g_db.SqlParameters.Add(gj_DG_type)
                 g_db.SqlParameters.Add(Size)

                 g_db.ExecSQLPara(sql)

                 ' Empties a per-model table whose name joins gj_name, "_graphy_param" and the
                 ' type, e.g. name X with type 7 gives [X_graphy_param7]. Doubling any "]" keeps
                 ' the whole name inside the bracketed identifier.
                 sql = "truncate table [" + gj_name.Replace("]", "]]") + "_graphy_param" + gj_type + "]"
                 g_db.ExecSQLPara(sql)
                 For iNum1 = 0 To nodes.Count - 1
                     Dim ele2 = CType(nodes.Item(iNum1), XmlElement)

                     Dim param = ele2.GetAttribute("param")
                     Dim value = ele2.GetAttribute("value")

                     Dim cauculate_method_name = ele2.GetAttribute("type")
                     Dim show_model = ele2.GetAttribute("show_model")
                     sql = "insert into Gj_DG_Rebar_graphy_param(id,gj_attr_id,param,value,cauculate_method_name,show_model)" _
                         & " values(@cgj_param_id,@cgj_dg_rebar_graphy_param_id,@cparam,@cvalue,@ccauculate_method_name,@cshow_model)"
                     ' The id is read before the parameter list is cleared, because the lookup
                     ' clears and uses the same SqlParameters collection.
                     Dim gj_param_id = GetNextGj_dg_graphy_paramId("Gj_DG_Rebar_graphy_param", g_db)
                     g_db.SqlParameters.Clear()
                     g_db.SqlParameters.Add(gj_param_id)
                     g_db.SqlParameters.Add(g_dg_raber_id)
                     g_db.SqlParameters.Add(param)
                     g_db.SqlParameters.Add(value)
                     g_db.SqlParameters.Add(cauculate_method_name)
                     g_db.SqlParameters.Add(show_model)
                     g_db.ExecSQLPara(sql)


                 Next
             Next
         Next
     End Sub

     ''' <summary>
     ''' Returns the next id as max(id)+1: a table whose highest id is 41 yields 42. An empty table
     ''' makes max return NULL, which yields 1. A failed query yields 0.
     ''' </summary>
     Private Function GetNextGj_dg_graphy_paramId(tabelName As String, ByVal g_db As DbClass) As Int32
         Dim database As System.Data.DataSet = Nothing
         Dim sql As String = ""
         sql = "select max([id]) from " + tabelName
         ' Cleared so that parameters left from the caller's last statement are not sent with this
         ' query.
         g_db.SqlParameters.Clear()
         If g_db.QueryInterfacePara(sql, database) = False Then Return 0
         If Convert.IsDBNull(database.Tables(0).Rows(0).Item(0)) Then Return 1 Else Return CType(database.Tables(0).Rows(0).Item(0), Int32) + 1
     End Function

     ''' <summary>
     ''' Logs in with the "GjConfig" setting and reloads the configuration from the fixed folder,
     ''' whose string ends with the separator that Add_DG_Raber expects.
     ''' </summary>
     Public Sub RebarGJAdd1()
         Dim g_db As New DbClass
         g_db.DbLogin("GjConfig")
         Dim g_gj_table = "GjConfig"
         Add_DG_Raber(g_db, "c:\\Config\\")

     End Sub

     ''' <summary>
     ''' Asks the user to pick one element, copies it 100 times, then places 100 columns of the
     ''' picked element's type. Each loop runs in its own transaction.
     ''' </summary>
     Public Sub CoptyElement(ByVal doc As Autodesk.Revit.DB.Document, ByVal commandData As ExternalCommandData)

         Dim revit As UIDocument = commandData.Application.ActiveUIDocument

         '提示用户选择一个图元 
         Dim item As Reference = revit.Selection.PickObject(ObjectType.Element, "Please Select One Element")

         Dim tran As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(doc, "Copy This Element")
         Try
             tran.Start()
             Dim i As Int32
             ' CopyElement takes an offset from the original element. i = 1 gives (-119, 118, 0)
             ' and i = 100 gives (871, 1108, 0), in Revit internal units.
             For i = 1 To 100
                 Dim xyz As XYZ = New XYZ(-129 + 10 * i, 108 + 10 * i, 0.0)
                 ElementTransformUtils.CopyElement(doc, item.ElementId, xyz)
             Next i
         Finally
             ' Commit runs in Finally with no Catch, so an exception during the copies still
             ' reaches the caller after the commit attempt.
             tran.Commit()
         End Try
         tran = New Autodesk.Revit.DB.Transaction(doc, "Copy This Element")
         Try
             ' The picked element's type is assigned to a FamilySymbol variable, so the pick must
             ' be a family instance for this conversion to succeed.
             Dim ft As FamilySymbol = doc.GetElement(doc.GetElement(item.ElementId).GetTypeId)
             Dim level1 As Level = doc.GetElement(New ElementId(358724))
             Dim level2 As Level = doc.GetElement(New ElementId(358725))
             tran.Start()
             Dim i As Int32
             For i = 1 To 100
                 ' Columns step by 13 units on X and Y at a fixed height, e.g. i = 1 gives (-116,
                 ' 121, 30.0196850393701). Each column spans level1 to level2.
                 CreateDetailElement.NewColumn(doc, ft, New XYZ(-129 + 13 * i, 108 + 13 * i, 30.0196850393701), 0.0, level1, level2, 0.0, 0.0, True)

             Next i
         Finally
             ' The status check keeps Commit from being called when an exception occurs before
             ' Start, such as during the type or level lookups above.
             If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()
         End Try

     End Sub
     Public Sub InsertZdyGJ()

     End Sub

 End Class

 <Transaction(TransactionMode.Manual), Journaling(JournalingMode.UsingCommandData), Regeneration(RegenerationOption.Manual)> _
 Public Class GirderSelDJClass
     Implements Autodesk.Revit.UI.IExternalCommand


     Private m_Handler As NewDjtEventHandler
     Private m_ExEvent As ExternalEvent

     ''' <summary>
     ''' Lets the user pick beams and opens the UpdateGirderDj dialog on them. The result is
     ''' Cancelled if the pick is abandoned or the dialog is cancelled.
     ''' </summary>
     Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
         Dim function1 = LockClass.WELSAVIOLockClass.GJCheckDog
         If function1 = False Then
             Return Autodesk.Revit.UI.Result.Failed
         End If

         LogTextClass.WriteLogText("Add single prestress beam...")
         InitRebarFuncCommandData(commandData)


         Dim frm As UpdateGirderDj
         Dim objs As IList(Of Reference) = Nothing
         ' PickObjects throws when the user cancels the selection, and any exception here is
         ' treated as a cancel.
         Try
             objs = commandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择梁进行单钢筋调整")
         Catch ex As Exception
             Return Autodesk.Revit.UI.Result.Cancelled
         End Try
         frm = New UpdateGirderDj()
         frm.commandData = commandData
         frm.list = objs
         BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(frm)

         ' The dialog is modal, so the command waits here until it closes. Any result other than
         ' Cancel counts as success.
         If frm.ShowDialog() = DialogResult.Cancel Then
             Return Autodesk.Revit.UI.Result.Cancelled
         End If

         Return Autodesk.Revit.UI.Result.Succeeded
     End Function
 End Class
 <Transaction(TransactionMode.Manual), Journaling(JournalingMode.UsingCommandData), Regeneration(RegenerationOption.Manual)>
 Public Class GirderDJClass
     Implements Autodesk.Revit.UI.IExternalCommand

     ''' <summary>
     ''' Opens GirderDJFrm for a plan view, but only when the project has at least one floor. Both
     ''' early exits still return Succeeded after showing a prompt.
     ''' </summary>
     Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
         Dim function1 = LockClass.WELSAVIOLockClass.GJCheckDog
         If function1 = False Then
             Return Autodesk.Revit.UI.Result.Failed
         End If
         LogTextClass.WriteLogText("Add the prestress radius distribute beam...")
         InitRebarFuncCommandData(commandData)
         Dim doc As Document = commandData.Application.ActiveUIDocument.Document
         Dim floorNumbers As Collection = Get_Revit_AllFloorNumber(doc)
         If floorNumbers.Count = 0 Then PromptWindow.FloorTips(doc) : Return Autodesk.Revit.UI.Result.Succeeded

         NewCustomRebarClass.CreateLineCategory1(doc)
         Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
         '判断当前视图是不是楼层平面视图
         If commandData.Application.ActiveUIDocument.ActiveView.GetType.ToString.Contains("ViewPlan") = False Then
             PromptWindow.SelectFloor(commandData.Application, "")
             Return Autodesk.Revit.UI.Result.Succeeded
         End If

         Dim frm As New GirderDJFrm

         frm.app = app
         frm.doc = doc
         frm.uiDoc = commandData.Application.ActiveUIDocument

         Dim myfamily As Autodesk.Revit.DB.Family = Nothing
         Dim tran As Transaction = New Transaction(doc, "ddfcs")
         ' The family lookup runs inside a started transaction that is committed in Finally. Its
         ' result is then handed to the form.
         Try
             tran.Start()
             myfamily = CreateDetailElement.GetFamily(m_doc, "djxjc")
         Finally
             tran.Commit()

         End Try

         frm.family = myfamily


         frm.commandData = commandData
         ' When a GirderDJFrm is already open, the new instance is not shown. Its load handler is
         ' run directly with Nothing arguments instead.
         If GirderDJFrm.IsOpenDialog = False Then
             BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(frm)
             frm.Show(Control.FromHandle(pub_handle))
         Else
             frm.GirderDJFrm_Load(Nothing, Nothing)
         End If
         Return Autodesk.Revit.UI.Result.Succeeded
     End Function
 End Class

 <Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
 Public Class NewRebarBMJClass
     Implements Autodesk.Revit.UI.IExternalCommand
     ''' <summary>
     ''' Prepares the shared NewCustomRebarClass fields for floor-hosted rebar and opens
     ''' NewFloorRebarDraw from a plan view.
     ''' </summary>
     Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
         Dim function1 = LockClass.WELSAVIOLockClass.GJCheckDog
         If function1 = False Then
             Return Autodesk.Revit.UI.Result.Failed
         End If
         LogTextClass.WriteLogText("Add geosynchronous profiling steel bars..")
         InitRebarFuncCommandData(commandData)
         Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
         Dim doc As Document = commandData.Application.ActiveUIDocument.Document
         Dim uidoc As UIApplication = commandData.Application
         Dim floorNumbers As Collection = Get_Revit_AllFloorNumber(doc)
         If floorNumbers.Count = 0 Then PromptWindow.FloorTips(doc) : Return Result.Succeeded

         '判断当前视图是不是楼层平面视图
         If uidoc.ActiveUIDocument.ActiveView.GetType.ToString.Contains("ViewPlan") = False Then
             PromptWindow.SelectFloor(uidoc, "")
             Return Autodesk.Revit.UI.Result.Succeeded
         End If

         ' These shared fields are set before the form is created, and the host class name is
         ' fixed to "Floor" for this command.
         NewCustomRebarClass.m_revit = commandData
         NewCustomRebarClass.m_app = commandData.Application.Application
         NewCustomRebarClass.m_activeDoc = commandData.Application.ActiveUIDocument.Document

         NewCustomRebarClass.m_HostClassName = "Floor"

         Dim floorRebarForm As New NewFloorRebarDraw

         ' The form is shown only when none is open and Init returns True. Otherwise the new
         ' instance is discarded without being shown.
         If NewFloorRebarDraw.IsFormOpen = False Then

             If floorRebarForm.Init Then
                 floorRebarForm.Panel1.Dock = DockStyle.Fill
                 BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(floorRebarForm)
                 floorRebarForm.Show(Control.FromHandle(pub_handle))

             End If

         End If
         Return Autodesk.Revit.UI.Result.Succeeded

     End Function
 End Class

 <Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
 Public Class CivilAirDefenseWall
     Implements Autodesk.Revit.UI.IExternalCommand
     Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
         Dim function1 = LockClass.WELSAVIOLockClass.GJCheckDog
         If function1 = False Then
             Return Autodesk.Revit.UI.Result.Failed
         End If
         InitRebarFuncCommandData(commandData)
         LogTextClass.WriteLogText("Civil Air Defense Wall")
         ' A single form instance is kept in RFQClass.form. A repeat run shows a message and
         ' brings the existing form to the front instead of opening another.
         If RFQClass.form Is Nothing Then
             RFQClass.form = New RFQForm()
             RFQClass.form.init(commandData.Application.ActiveUIDocument)
             BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(RFQClass.form)
             RFQClass.form.Show(Control.FromHandle(pub_handle))
         Else
             MsgBox("このコマンドはすでに実行されました。", MsgBoxStyle.OkOnly, "提示")
             RFQClass.form.Focus()
         End If
         Return Autodesk.Revit.UI.Result.Succeeded
     End Function
 End Class

 <Transaction(TransactionMode.Manual), Journaling(JournalingMode.UsingCommandData), Regeneration(RegenerationOption.Manual)>
 Public Class UndergroundDiaphragmWallCmd
     Implements Autodesk.Revit.UI.IExternalCommand
     ''' <summary>
     ''' Opens the underground diaphragm wall form, pre-filled with the selected wall when exactly
     ''' one suitable element is selected.
     ''' </summary>
     Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

         LogTextClass.WriteLogText("UndergroundDiaphragmWall")
         InitRebarFuncCommandData(commandData)
         Dim doc = commandData.Application.ActiveUIDocument.Document
         Dim floorNumbers As Collection = Get_Revit_AllFloorNumber(doc)
         ' This command needs at least two floors, so a project with one floor also gets the floor
         ' prompt.
         If floorNumbers.Count <= 1 Then PromptWindow.FloorTips(doc) : Return Result.Succeeded

         Dim es As List(Of Element) = RevitLib.GetRevitElementClass.GetElementByClassName(doc, "UndergroundDiaphragmWall")


         ' With no element of this class name in the project, a message is shown and the command
         ' still returns Succeeded.
         If es.Count = 0 Then
             MsgBox("当前项目不存在地下连续墙,无法执行地下连续墙定义,请检查项目中地连续墙族是否已正确载入为项目参数赋值为'地下连续墙'！", MsgBoxStyle.ApplicationModal, "提示")
             Return Autodesk.Revit.UI.Result.Succeeded
         End If

         ' When the form is already open, the command returns quietly without opening another.
         If RebarLib.UndergroundDiaphragmWallForm.IsOpen Then Return Result.Succeeded

         Dim form = New RebarLib.UndergroundDiaphragmWallForm
         form.doc = doc

         Dim ids As List(Of ElementId) = commandData.Application.ActiveUIDocument.Selection.GetElementIds()
         ' The selection is used only when it holds exactly one element whose property, as named
         ' in the call, equals "UndergroundDiaphragmWall". Otherwise the form opens with no
         ' instance set.
         If ids.Count = 1 Then
             Dim e = doc.GetElement(ids(0))
             If RevitDBOClass.GetPropertyValue(e, "系统类型", doc) = "UndergroundDiaphragmWall" Then
                 form.Instance = e
             End If
         End If
         BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(form)
         form.Show(Control.FromHandle(pub_handle))

         Return Autodesk.Revit.UI.Result.Succeeded
     End Function
 End Class

 <Transaction(TransactionMode.Manual), Journaling(JournalingMode.UsingCommandData), Regeneration(RegenerationOption.Manual)>
 Public Class RebarRelationClass
     Implements Autodesk.Revit.UI.IExternalCommand

     ''' <summary>
     ''' Opens RebarRelationForm. There is no open-form check here, so each run creates and shows
     ''' another form.
     ''' </summary>
     Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
         Dim function1 = LockClass.WELSAVIOLockClass.GJCheckDog
         If function1 = False Then
             Return Autodesk.Revit.UI.Result.Failed
         End If
         LogTextClass.WriteLogText("Single Rebar Relation Form")
         Dim doc = commandData.Application.ActiveUIDocument.Document
         ' doc is assigned through the class name, so it is shared by all RebarRelationForm
         ' instances, while uiApp is set on each instance.
         RebarRelationForm.doc = doc
         Dim uiapp As UIApplication = commandData.Application
         Dim form = New RebarRelationForm()
         form.uiApp = uiapp
         BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(form)
         form.Show(Control.FromHandle(pub_handle))

         Return Autodesk.Revit.UI.Result.Succeeded
     End Function

 End Class
