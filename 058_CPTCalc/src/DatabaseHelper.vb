' Finds the pub_cpt_item row linked to a Revit element id and, if there is none, inserts one built
' from the element's name and its 类名 parameter, then returns the row id. A failed query returns
' -1.
Imports Autodesk.Revit.DB
Imports SqlDbOperating.SqlPublicModule
Imports SqlDbOperating.DBOperationClass
Imports RevitLib.RevitDBOClass

Public Class DatabaseHelper

    '根据revitid获取building=3，类名=2，item的id
    '不存在则插入一个，返回id
    '返回-1则失败
    Public Shared Function GetpubIdByRevitId(ByVal revitid As Integer) As Integer
        Dim sqlStr = "SELECT pub_cpt_itemId FROM pub_cpt_item WHERE  revitid =@@0"
        Dim ds As DataSet = Nothing


        ' g_db is shared, so its parameter list is cleared first. The single value added here
        ' fills the @@0 placeholder in sqlStr.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(revitid)
        If Not g_db.QueryInterfacePara(sqlStr, ds, "670955896") Then
            Return -1
        End If
        '如果不存在插入一条
        If ds.Tables(0).Rows.Count = 0 Then
            ' The new row uses curId for three of the insert arguments and the element's own id as
            ' the last one. The method returns curId without reading the row back.
            Dim curId As Integer = GetNextPub_cpt_itemId()
            Dim eid = New ElementId(revitid)
            Dim ele As Autodesk.Revit.DB.Element = m_doc.GetElement(eid)
            Dim classid As Integer = GetClassIdByClassName(GetPropertyValue(ele, "类名", m_doc))
            Insertpub_cpt_item(classid, curId, ele.Name, "", curId, curId, ele.Id.IntegerValue)
            ds.Dispose()
            ds = Nothing
            Return curId
        End If
        ' If several rows share this revitid, the first row returned decides the result.
        Return CType(ds.Tables(0).Rows(0)(0), Integer)
    End Function
End Class
