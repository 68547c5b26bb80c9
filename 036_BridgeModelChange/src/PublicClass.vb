' Holds the data types behind a bridge substructure grid and the Revit external-event handler that
' turns grid rows into family instances. StructureCreate.QL reads PipeCapClass rows from
' Controldata. It first deletes instances an earlier run generated, which carry the 桥梁 property
' set to 1. It then places one instance per row, fills its parameters from the row's ParaInfo as
' parsed by subme.DealWithInfo, and records pending rotations and mirror planes. Rotations and
' mirrors run afterwards in separately committed transactions, and the remaining classes are plain
' holders for parameter pairs, rotation records and geometry data.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraGrid
Imports System.Text.RegularExpressions
Imports RevitLibIxreVik

''' <summary>
''' One grid row describing an instance to place. Setters validate user edits; when input is
''' rejected they show a message and keep the old value. The constructors skip that validation and
''' format all four numbers to at most three decimals, so a non-numeric constructor argument throws
''' from CDbl.
''' </summary>
Public Class PipeCapClass
    Public _Familytype As String
    Public _PipeName As String
    Public _Xcoord As String
    Public _Ycoord As String
    Public _Zcoord As String
    ''' <summary>
    ''' Mirror plane. Only the eight-argument constructor sets it, and while it is Nothing QL leaves
    ''' the instance unmirrored.
    ''' </summary>
    Public _Axisline As Plane
    Public _Azimuth As String
    Public _ParaInfo As String
    Public Property Familytype As String
        Get
            Return _Familytype
        End Get
        Set(value As String)
            _Familytype = value
        End Set
    End Property
    Public Property PipeName As String
        Get
            Return _PipeName
        End Get
        Set(value As String)
            ' An invalid chainage leaves _PipeName unchanged, because judgePipe has already shown
            ' the message and returned False.
            If judgePipe(value) = True Then
                _PipeName = value
            End If
        End Set
    End Property
    Public Property Xcoord As String
        Get
            Return _Xcoord
        End Get
        Set(value As String)
            If judgeXYZ(value) = True Then
                ' Only X is reformatted on edit: "12.34567" is stored as "12.346" and "5.000" as
                ' "5".
                _Xcoord = CDbl(value).ToString("0.###")
            End If
        End Set
    End Property
    Public Property Ycoord As String
        Get
            Return _Ycoord
        End Get
        Set(value As String)
            If judgeXYZ(value) = True Then
                _Ycoord = value
            End If
        End Set
    End Property
    Public Property Zcoord As String
        Get
            Return _Zcoord
        End Get
        Set(value As String)
            If judgeXYZ(value) = True Then
                _Zcoord = value
            End If
        End Set
    End Property
    Public Property Azimuth As String
        Get
            Return _Azimuth
        End Get
        Set(value As String)
            ' Validated like a coordinate; QL reads it with CDbl and passes it to RotateElement,
            ' which takes radians.
            If judgeXYZ(value) = True Then
                _Azimuth = value
            End If

        End Set
    End Property
    Public Property ParaInfo As String
        Get
            Return _ParaInfo
        End Get
        Set(value As String)
            _ParaInfo = value
        End Set
    End Property
    Sub New(ByVal familyType As String, ByVal pipeName As String, ByVal xcoord As String, ByVal ycoord As String, ByVal zcoord As String, ByVal azimuth As String, ByVal paraInfo As String)
        _Familytype = familyType
        _PipeName = pipeName
        _Xcoord = CDbl(xcoord).ToString("0.###")
        _Ycoord = CDbl(ycoord).ToString("0.###")
        _Zcoord = CDbl(zcoord).ToString("0.###")
        _Azimuth = CDbl(azimuth).ToString("0.###")
        _ParaInfo = paraInfo
    End Sub
    Sub New(ByVal familyType As String, ByVal pipeName As String, ByVal xcoord As String, ByVal ycoord As String, ByVal zcoord As String, ByVal axisline As Plane, azimuth As String, ByVal paraInfo As String)
        _Familytype = familyType
        _PipeName = pipeName
        _Xcoord = CDbl(xcoord).ToString("0.###")
        _Ycoord = CDbl(ycoord).ToString("0.###")
        _Zcoord = CDbl(zcoord).ToString("0.###")
        _Azimuth = CDbl(azimuth).ToString("0.###")
        _ParaInfo = paraInfo
        _Axisline = axisline
    End Sub
    Private Function judgePipe(ByVal value As String) As Boolean
        Dim flag As Boolean = True
        Dim regex1 As Regex
        ' Accepts K, digits, a plus sign, digits, a dot and exactly three digits, so "K12+345.678"
        ' passes and "K12+345.67" fails. Both digit runs around the plus sign may be empty, so
        ' "K+.123" also passes.
        regex1 = New Regex("^K\d*\+\d*\.\d{3}$")
        If regex1.IsMatch(value) <> True Then
            MsgBox("请输入格式为 Kxx+xxx.xx的桩号", vbInformation, "提示")
            flag = False
        End If
        Return flag
    End Function
    ''' <summary>
    ''' IsNumeric alone decides; value is only read even though it is passed ByRef.
    ''' </summary>
    Private Function judgeXYZ(ByRef value As Object) As Boolean
        Dim flag As Boolean = True
        If Not IsNumeric(value) Then
            flag = False
            MsgBox("请输入数字", vbInformation, "提示")
        End If
        Return flag
    End Function
    Sub New()

    End Sub
End Class
''' <summary>
''' Name/value pair for one family parameter, as returned by SubstructureForm.DealWithInfo and
''' applied by QL.
''' </summary>
Public Class ParaClass
    Private _para As String
    Private _dataval As String
    Public Property Para As String
        Get
            Return _para
        End Get
        Set(value As String)
            _para = value
        End Set
    End Property
    Public Property Dataval As String
        Get
            Return _dataval
        End Get
        Set(value As String)
            _dataval = value
        End Set
    End Property
    Sub New(ByVal para As String, ByVal dataval As String)
        _para = para
        _dataval = dataval
    End Sub
    Sub New()

    End Sub
End Class
Public Class ExcelClass
    Public famname As String
    Public paralist As Dictionary(Of String, String)
    Sub New()

    End Sub
End Class
Public Class originClass
    Public bh As String
    Public whichbridge As String
    Public famtype As String
    Public zhtype As String
    Public offset As String
    Public zcoord As String
    Sub New()

    End Sub
End Class
Public Class InsParaClass
    Public height As Double
    Public width As Double
    Public length As Double
    Public angle As Double

    Public glline As XYZ
    Sub New()

    End Sub
End Class
Public Class GlDataClass
    Public glline As Line
    Public height As Double
    Sub New()

    End Sub
End Class
Public Class ZJDataClass
    Public edge As String
    Public xyzlist As XYZ
    Public zh As Double
    Sub New(ByVal edge As String, ByVal xyzlist As XYZ, ByVal zh As Double)
        Me.edge = edge
        Me.xyzlist = xyzlist
        Me.zh = zh
    End Sub
End Class
''' <summary>
''' External-event handler. The caller must set Doc, gn, Controldata and subme before raising the
''' event, since Execute reads them when Revit calls it.
''' </summary>
Public Class StructureCreate
    Implements IExternalEventHandler
    Public Doc As Document
    Public Zsymbol As String
    Public gn As String
    Public uidoc As UIDocument
    Public Controldata As GridControl
    Public Paradata As GridControl
    Public subme As SubstructureForm
    Private qlDone As Boolean
    Sub New()

    End Sub
    ''' <summary>
    ''' Only the "QL" mode does anything. qlDone is set last in QL, so any exception leaves it False
    ''' and only the error message appears.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        If gn = "QL" Then
            Call QL()
            If qlDone Then
                MsgBox("生成成功", vbInformation, "提示")
            End If
        Else
            Exit Sub
        End If

    End Sub
    Private Sub QL()
        qlDone = False
        ' Collected once, outside the transaction; each row then picks its type from this list by
        ' Name.
        Dim familylist = New FilteredElementCollector(Doc).OfCategory(BuiltInCategory.OST_GenericModel).OfClass(GetType(FamilySymbol)).ToList
        ' Each row looks up its own type inside the Try.
        Dim familysymbol As FamilySymbol = Nothing
        ' One Transaction object is restarted for each phase. Each Commit is final, so a failure
        ' in a later phase undoes only that phase.
        Dim tran1 As New Transaction(Doc, "ts")
        Try
            Dim listtype() As String = {"台帽", "背墙", "挡块（桥台）", "垫石", "耳墙"}
            Dim rotatelist As New List(Of RotateClass)
            Dim yichulist As New List(Of ElementId)
            Dim mirrodirc As New Dictionary(Of ElementId, Plane)
            tran1.Start()

            Dim allplist = New FilteredElementCollector(Doc).OfCategory(BuiltInCategory.OST_GenericModel).OfClass(GetType(FamilyInstance)).ToList
            ' Removes the output of an earlier run, meaning instances whose 桥梁 property is 1.
            ' Instances with an empty value are left alone.
            For Each p In allplist
                Dim para As String = RevitDBOClass.GetPropertyValue(p, "桥梁", Doc)
                If para <> "" Then
                    If para = 1 Then
                        yichulist.Add(p.Id)
                    End If
                End If
            Next
            Doc.Delete(yichulist)
            For Each m As PipeCapClass In CType(Controldata.DataSource, List(Of PipeCapClass))
                Dim structurename = m.Familytype
                Dim height As Double = 0
                ' If no type has this name the lookup gives Nothing, and the IsActive call then
                ' throws, which rolls back the whole placement phase.
                familysymbol = familylist.Where(Function(ela) ela.Name = structurename).ElementAtOrDefault(0)
                If familysymbol.IsActive = False Then
                    familysymbol.Activate()
                End If
                ' Z is in metres and is converted to feet, e.g. 2.5 → 2500/304.8 ≈ 8.202. X and Y
                ' reach Revit unconverted.
                Dim allxyz As New XYZ(CDbl(m.Xcoord), CDbl(m.Ycoord), CDbl(m.Zcoord) * 1000 / 304.8)
                Dim newins As FamilyInstance = Doc.Create.NewFamilyInstance(allxyz, familysymbol, [Structure].StructuralType.NonStructural)
                ' Marks the new instance so the deletion loop above removes it on the next run.
                RevitLibIxreVik.RevitDBOClass.AddProperty(newins, RevitLibIxreVik.RevitDBOClass.GetEntity("桥梁", Doc, Nothing, ""))
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(newins, "桥梁", 1, Doc)
                '--------------------------------------------------------------------
                '参数匹配
                '-----------------------------------------------------------------------------
                '--长度宽度高度参数   横坡参数
                '------------------------------------------------------------------------------------
                Dim paraarry = m.ParaInfo
                Dim paradatainfoes As List(Of ParaClass) = subme.DealWithInfo(paraarry)
                '-------------------------------------------------------------------------------
                For Each ka In paradatainfoes
                    ' Parameters the instance lacks, and values that are not numeric, are skipped
                    ' without a message.
                    If newins.GetParameters(ka.Para).Count > 0 Then
                        If IsNumeric(ka.Dataval) Then
                            If ka.Para = "横坡" Then
                                ' 横坡 is set through its display-unit string, so the number goes in
                                ' without the metre-to-feet conversion.
                                newins.LookupParameter(ka.Para).SetValueString(CDbl(ka.Dataval))
                            Else
                                ' Lengths given in metres are converted to feet, e.g. 0.5 →
                                ' 500/304.8 ≈ 1.640; read-only parameters are left as they are.
                                Dim paralength As Double = ka.Dataval * 1000 / 304.8
                                If newins.LookupParameter(ka.Para).IsReadOnly = False Then
                                    newins.LookupParameter(ka.Para).Set(paralength)
                                End If
                            End If
                        End If
                    End If
                Next

                '判断
                '------------------
                If CDbl(m.Azimuth) <> 0 Then
                    ' Vertical axis through the insertion point, so the instance turns in plan
                    ' about where it was placed.
                    Dim rotateline As Line = Line.CreateBound(allxyz, allxyz + New XYZ(0, 0, 1))
                    Dim angle As Double
                    If m.Familytype = "盖梁" Then
                        ' This family type is turned a further half turn, so an Azimuth of 1 gives
                        ' about 4.142 radians.
                        angle = (CDbl(m.Azimuth)) + Math.PI
                    Else
                        angle = (CDbl(m.Azimuth))
                    End If

                    Dim rc As New RotateClass(rotateline, newins.Id, angle)
                    rotatelist.Add(rc)
                End If
                ' Reads the field directly, and only the plane-taking constructor fills it.
                If Not m._Axisline Is Nothing Then
                    mirrodirc.Add(newins.Id, m._Axisline)
                End If

            Next
            ' The placement phase is committed before the rotate phase starts. Rotations run
            ' before mirrors, so the mirrored copies carry the rotation.
            tran1.Commit()
            tran1.Start("rotate")
            For Each v In rotatelist
                ElementTransformUtils.RotateElement(Doc, v.insid, v.rotateline, v.angle)
            Next
            tran1.Commit()
            Dim allnow As New List(Of ElementId)
            tran1.Start("mirror")
            For Each x In mirrodirc.Keys
                ' MirrorElement creates a mirrored copy. The original is queued for deletion, so
                ' only the copy remains after the "del" phase.
                ElementTransformUtils.MirrorElement(Doc, x, mirrodirc(x))
                allnow.Add(x)
            Next
            tran1.Commit()
            tran1.Start("del")
            Doc.Delete(allnow)
            tran1.Commit()
            qlDone = True
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Only the phase still open can be rolled back; phases already committed stay in the
            ' model.
            If tran1.GetStatus() = TransactionStatus.Started Then
                tran1.RollBack()
            End If
        Finally
            tran1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Name Revit reports for this handler; it is a fixed string.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "name"
    End Function
End Class
Public Class InnerDataDClass
    Public famName As String
    Public zhName As String
    Public offsetName As String
    Sub New()

    End Sub
End Class
''' <summary>
''' A rotation collected during placement and applied in QL's rotate phase: the element insid turns
''' by angle, in radians, about rotateline.
''' </summary>
Public Class RotateClass
    Public rotateline As Line
    Public insid As ElementId
    Public angle As Double
    Sub New(ByVal rotateline As Line, ByVal insid As ElementId, ByVal angle As Double)
        Me.rotateline = rotateline
        Me.insid = insid
        Me.angle = angle
    End Sub
End Class
