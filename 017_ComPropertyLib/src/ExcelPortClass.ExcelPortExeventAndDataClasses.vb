' Revit external event handler that runs an Excel import, an Excel export or a value save on
' Revit's API context, chosen by the type string. It also holds the field and element data handed
' to the export. The caller fills doc, type and the fields the chosen branch needs before raising
' the event, and Execute reads them when Revit calls it.
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik

Public Class ExcelPortExevent
    Implements Autodesk.Revit.UI.IExternalEventHandler
    Public doc As Document
    Public ProperData As ProperDataClass
    ''' <summary>
    ''' Selects the branch: "import", "export" or "save". Any other value, including Nothing, makes
    ''' Execute do nothing.
    ''' </summary>
    Public type As String
    Public SaveValue As String = ""
    Public m_data As DataSaveInDataStorage
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        If type = "import" Then
            ImportExcel()
        ElseIf type = "export" Then
            ExPortExcel()
        ElseIf type = "save" Then
            If m_data IsNot Nothing Then
                ' Writing to the document needs an open transaction. If SetPropertyValue or Commit
                ' throws, a message is shown and the transaction is rolled back.
                Dim traS As New Transaction(doc, "save")
                Try
                    traS.Start()
                    m_data.SetPropertyValue("属性反写功能", SaveValue)
                    traS.Commit()
                Catch ex As Exception
                    MsgBox("属性反写数据保存出错", , "提示")
                    traS.RollBack()
                End Try
            End If
        End If
    End Sub
    Private Sub ImportExcel()
        ' A success message appears only when ReadExcel returns True; a False result gives no
        ' feedback here.
        If ExcelPortClass.ReadExcel(doc) = True Then
            MessageBox.Show("导入成功", "提示")
        End If
    End Sub
    Private Sub ExPortExcel()
        If ExcelPortClass.ExportExcel(ProperData, doc) = True Then
            MessageBox.Show("导出成功", "提示")
        End If
    End Sub
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return ""
    End Function

End Class

Public Class ProperDataClass
    Public FieldDatas As New List(Of FieldDataClass)
    Public element As New List(Of Integer)
    ''' <summary>
    ''' The constructor replaces the lists built by the field initializers with the caller's
    ''' instances, so passing Nothing leaves the field Nothing.
    ''' </summary>
    Public Sub New(ByVal FieldDatas As List(Of FieldDataClass), ByVal element As List(Of Integer))
        Me.FieldDatas = FieldDatas
        Me.element = element
    End Sub
End Class

Public Class FieldDataClass
    Private _fieldName As String
    Public Property FieldName() As String
        Get
            Return _fieldName
        End Get
        Set(ByVal value As String)
            _fieldName = value
        End Set
    End Property


    Private _fieldId As String
    Public Property FieldId() As String
        Get
            Return _fieldId
        End Get
        Set(ByVal value As String)
            _fieldId = value
        End Set
    End Property
    ''' <summary>
    ''' FieldId arrives as an Integer but the property is a String, so VB converts it implicitly;
    ''' for example, 42 is stored as "42".
    ''' </summary>
    Public Sub New(ByVal FieldName As String, ByVal FieldId As Integer)
        Me.FieldName = FieldName
        Me.FieldId = FieldId
    End Sub

End Class
