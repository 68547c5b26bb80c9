' A family picker that works like the duct accessory form but lists .jpg previews from its own
' folder, given by CommFun.GetFamilyFilePath. The form load and the search button both rebuild
' listView1 with 70×70 thumbnails whose base names contain the search text. Double-clicking an
' item turns its name into an .rfa path in the same folder. It records the name, the path and this
' form in LayoutCommInfo, then raises the external event so the family can be loaded within
' Revit's API context.
Imports System.Drawing
Public Class HVACFrm
    Dim path As String = CommFun.GetFamilyFilePath("通用设备")
    Public eventHandler As Autodesk.Revit.UI.ExternalEvent = Nothing
    Private Sub DuctAccessoryFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' An empty search string matches every file name, so the initial view shows all previews.
        FindFGLissView("")
    End Sub


    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click
        FindFGLissView(txtName.Text.Trim)
    End Sub

    Private Sub FindFGLissView(ByVal fgName As String)
        If Not System.IO.Directory.Exists(path) Then
            MessageBox.Show("找不到文件夹路径：" & vbCr & path, "提示")
            Exit Sub
        End If
        ' Only .jpg files are read, so a family with only a .png preview never appears here.
        Dim FirstImgList() As String = System.IO.Directory.GetFiles(path, "*.jpg")
        listView1.Items.Clear()
        listView1.View = View.LargeIcon '设置图标
        Dim imgList = New ImageList()
        imgList.ImageSize = New Size(70, 70) ' 设置图片尺寸大小
        Dim listName As IList(Of String) = New List(Of String)
        Dim curName As String = ""
        For Each item As String In FirstImgList
            curName = PeltaTia.FileHelpClass.GetFileName(item, False)
            ' Matching is a case-sensitive substring test, so "ab" matches "xaby" but not "XAB".
            If curName.Contains(fgName) Then
                listName.Add(curName)
                Using img As Image = Image.FromFile(item)
                    ' Cloning into a new Bitmap lets the file-loaded image be disposed at End
                    ' Using, which releases the file.
                    imgList.Images.Add(New Bitmap(img))
                End Using
            End If
        Next
        Dim oldImgList As ImageList = listView1.LargeImageList
        listView1.LargeImageList = imgList
        ' Disposing the previous ImageList after the swap releases the bitmaps of the last search.
        If oldImgList IsNot Nothing Then oldImgList.Dispose()
        listView1.BeginUpdate()
        For i = 0 To listName.Count - 1
            ' 创建ListView用于放置数据
            Dim item As New ListViewItem()
            ' The image index lines up with i because a name and its image are appended in the
            ' same iteration.
            item.ImageIndex = i
            item.Text = listName(i)
            listView1.Items.Add(item)
        Next i
        listView1.EndUpdate()
    End Sub

    Private Sub listView1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles listView1.MouseDoubleClick
        Dim info As ListViewHitTestInfo = listView1.HitTest(e.X, e.Y)
        If Not info.Item Is Nothing Then
            Dim curName As String = info.Item.Text.Trim
            ' The .rfa is expected next to its preview; for example, folder D:\Lib and item "B"
            ' give D:\Lib\B.rfa.
            Dim curPath As String = Convert.ToString(path & "\") & curName & ".rfa"
            LayoutCommInfo.fileName = curName
            LayoutCommInfo.filePath = curPath
            LayoutCommInfo.CurrentFrm = Me
            ' LayoutCommInfo is filled first, because the event handler runs later and reads only
            ' these shared values.
            eventHandler.Raise()
        End If
    End Sub
End Class
