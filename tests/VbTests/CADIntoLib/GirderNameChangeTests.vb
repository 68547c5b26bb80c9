Imports System.Data.SqlServerCe
Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 梁名称转化 (069 GirderNameChangeForm, opened by GirderNameChangeCmd once its licence check has passed): 梁名称识别
    ''' lists the beam names and sizes that the labels of the chosen layers give (KL, DL, LL, L rules), one row a name;
    ''' 确定 makes a type of the rectangular beam family (CX矩形梁) for each row, named by the beam and its size; closing
    ''' the window saves its rules and lets the commands start again.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class GirderNameChangeTests
        Private _db As SqlDB.DbClass

        ''' <summary>The project database with the tables the form reads: its settings (fm_bjsb_history) and the
        ''' component library's beams (pub_cpt_item, pub_cpt_class, pub_cpt_item_param), here empty.</summary>
        <SetUp>
        Public Sub ProjectDatabase()
            Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "girder-name-" & Guid.NewGuid().ToString("N"))
            IO.Directory.CreateDirectory(folder)
            Dim file = IO.Path.Combine(folder, "MainDB.sdf")
            Using engine As New SqlCeEngine("Data Source=" & file)
                engine.CreateDatabase()
            End Using
            _db = New SqlDB.DbClass()
            _db.DbLogin(file, "")
            For Each stmt In {"create table fm_bjsb_history (id int, BJName nvarchar(100), BJinfo nvarchar(200), BJType nvarchar(20), BJMemo nvarchar(100))",
                              "create table pub_cpt_class (id int, typename nvarchar(50))",
                              "create table pub_cpt_item (id int, pid int, name nvarchar(50))",
                              "create table pub_cpt_item_param (id int, pid int, value int)"}
                _db.SqlParameters.Clear()
                If Not _db.ExecSQLPara(stmt, True, "") Then Throw New InvalidOperationException(stmt)
            Next
            SqlDbOperating.SqlPublicModule.g_db = _db
        End Sub

        <TearDown>
        Public Sub Close()
            SqlDbOperating.SqlPublicModule.g_db = Nothing
            _db.Dispose()
        End Sub

        Private Shared Function Button(form As Form, name As String) As Button
            Return CType(form.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form), Button)
        End Function

        ''' <summary>The plan with the rectangular beam family (CX矩形梁) and its one type, 矩形梁 250 x 500.</summary>
        Private Shared Function Model() As MepDrawing
            Return New MepDrawing({<Family id="9" name="CX矩形梁" category="OST_StructuralFraming">
                                         <Symbol id="10" name="矩形梁"><Param name="b" type="Length" value="250"/><Param name="h" type="Length" value="500"/></Symbol>
                                     </Family>})
        End Function

        ''' <summary>The beam types in the plan, as "name b x h (mm)", sorted.</summary>
        Private Shared Function Types(drawing As MepDrawing) As List(Of String)
            Return New FilteredElementCollector(drawing.Doc).OfClass(GetType(FamilySymbol)).Cast(Of FamilySymbol)().
                Select(Function(s) s.Name & " " & Math.Round(s.LookupParameter("b").AsDouble() * 304.8) & "x" & Math.Round(s.LookupParameter("h").AsDouble() * 304.8)).OrderBy(Function(s) s).ToList()
        End Function

        <Test>
        Public Sub EachBeamNameOfTheLabelsBecomesABeamTypeOfItsSize()
            Dim drawing As MepDrawing = Model()
            ' KL1 labelled twice; L2's size written apart from its name (paired by nearness); XZ1 fits no rule
            drawing.Link(MepDrawing.DxfText("BEAM_TEXT", 0, 0, "KL1(2) 300x600"), MepDrawing.DxfText("BEAM_TEXT", 8000, 0, "KL1(2) 300x600"),
                         MepDrawing.DxfText("BEAM_TEXT", 0, 4000, "L2(1)"), MepDrawing.DxfText("BEAM_TEXT", 0, 3600, "200x400"),
                         MepDrawing.DxfText("BEAM_TEXT", 0, 9000, "XZ1 300x300"))
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Using form As New CADIntoLibIxreVik.GirderNameChangeForm(), boxes As New MessageBoxWatcher()
                form.Init(New Collection From {drawing.Layer("BEAM_TEXT")}, New Collection, drawing.Layers)
                ' what GirderNameChangeCmd registers
                FuncIxreVik.PubModule.m_Handler.m_FormType = FuncIxreVik.FormType.GirderForm
                FuncIxreVik.PubModule.m_Handler.m_Form = form
                form.Show()
                Button(form, "BtnSB").PerformClick()
                Button(form, "BtnSure").PerformClick()
                Assert.That(boxes.Texts, Has.Some.StartsWith("成功识别2个梁类型"))
                ' the user closes the window (its rules are saved): the commands start again (as far as their licence check)
                form.Close()
            End Using
            Assert.That(CommandStart.Boxes(New CADIntoLibIxreVik.GirderNameChangeCmd(), CADIntoLibIxreVik.PubModule.commandData), [Is].EqualTo({"没有检测到加密狗"}))
            Dim saved As DataSet = Nothing
            _db.SqlParameters.Clear()
            Assert.That(_db.QueryInterfacePara("select BJinfo from fm_bjsb_history where BJName='GirderNameChange UIData'", saved, ""), [Is].True)
            Assert.That(saved.Tables(0).Rows.Count, [Is].EqualTo(1))
            Assert.That(Types(drawing), [Is].EqualTo({"KL1(2)(300x600) 300x600", "L2(1)(200x400) 200x400", "矩形梁 250x500"}))
        End Sub

        ''' <summary>A name written without its size takes the size the component library holds for that name.</summary>
        <Test>
        Public Sub ANameWithoutItsSizeTakesTheSizeOfTheLibrary()
            For Each stmt In {"insert into pub_cpt_class values (1, '次梁')", "insert into pub_cpt_item values (1, 1, 'L3')",
                              "insert into pub_cpt_item_param values (1, 1, 250)", "insert into pub_cpt_item_param values (2, 1, 500)"}
                _db.SqlParameters.Clear()
                Assert.That(_db.ExecSQLPara(stmt, True, ""), [Is].True)
            Next
            Dim drawing As MepDrawing = Model()
            drawing.Link(MepDrawing.DxfText("BEAM_TEXT", 0, 0, "L3(1)"))
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Using form As New CADIntoLibIxreVik.GirderNameChangeForm(), boxes As New MessageBoxWatcher()
                form.Init(New Collection From {drawing.Layer("BEAM_TEXT")}, New Collection, drawing.Layers)
                FuncIxreVik.PubModule.m_Handler.m_FormType = FuncIxreVik.FormType.GirderForm
                FuncIxreVik.PubModule.m_Handler.m_Form = form
                form.Show()
                Button(form, "BtnSB").PerformClick()
                Button(form, "BtnSure").PerformClick()
                form.Close()
            End Using
            Assert.That(Types(drawing), [Is].EqualTo({"L3(1)(250x500) 250x500", "矩形梁 250x500"}))
        End Sub
    End Class
End Namespace
