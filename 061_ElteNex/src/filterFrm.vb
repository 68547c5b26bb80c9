' Dialog that shows a caller-supplied list of family type entries in a tree list; the constructor
' stores the document and list, then binds that list as the tree's data source.
Imports DevExpress.XtraTreeList.Columns
Public Class filterFrm
    Private mDoc As Autodesk.Revit.DB.Document = Nothing
    Private mElemFamTypeList As List(Of FamilyTypeModel) = Nothing

    Private Sub btnConfirm_Click(sender As Object, e As EventArgs) Handles btnConfirm.Click
    End Sub

    Private Sub btnColse_Click(sender As Object, e As EventArgs) Handles btnColse.Click

    End Sub

    Private Sub filterFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' Must run only after mElemFamTypeList is assigned in the constructor, since it binds whatever
    ''' that field holds.
    ''' </summary>
    Private Sub GetListFame()
        treeListType.DataSource = mElemFamTypeList
    End Sub
    Friend Sub New(ByVal doc As Autodesk.Revit.DB.Document, elemFamTypeList As List(Of FamilyTypeModel))

        ' This call is required by the designer.
        InitializeComponent()

        mDoc = doc
        mElemFamTypeList = elemFamTypeList
        ' Add any initialization after the InitializeComponent() call.
        GetListFame()
    End Sub
End Class
