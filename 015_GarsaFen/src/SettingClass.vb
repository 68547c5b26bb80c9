' Stores per-room settings that map a room name to the element ids for its 天棚, 楼地面, 踢脚线, 内墙面 and
' 墙裙 slots, plus a 房间设置 flag. The settings are kept in two separate forms. ReadRoomSet and
' SaveRoomSet use properties on a TextNoteType in the Revit document. ReadRoomSetting and
' SaveRoomSetting use an AutoRoom.xml file in a folder named after the document. Both readers
' check each stored id by loading the element and comparing its 构件类型 property with the slot's
' label, and they drop any id that fails. Each room becomes a RoomSettingData keyed by its name in
' a VB Collection. SaveRoomSet writes only to a type that already exists, so ReadRoomSet must have
' created it first.
Imports System.Xml
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports System.IO

Public Class SettingClass
    ''' <summary>
    ''' 读取房间配置
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function ReadRoomSet(ByVal doc As Document) As Collection
        ' Looks up the element type named 房间设置. If there is none, a TextNoteType "RoomSet" is
        ' created and the 房间设置 entity is attached to it. That changes the document, so a Revit
        ' transaction must be open when this runs on a document that has no such type.
        Dim Els = GetRevitElementClass.GetElementType(doc, "房间设置")
        Dim roomSet As TextNoteType = Nothing
        If Els.Count = 0 Then
            roomSet = GeometryClass.NewTextNoteType(doc, "RoomSet", -1, 0, False, 0.004938)
            RevitDBOClass.AddProperty(roomSet, RevitDBOClass.GetEntity("房间设置", doc, Nothing, ""))
        Else
            roomSet = Els(0)
        End If
        Dim roomDataCol As New Collection
        ' The seven property strings are parallel lists separated by ";". Entry i of each list
        ' belongs to room i of 房间名. Every list must have at least as many entries as 房间名, or the
        ' indexing below fails.
        Dim sNames As String = RevitDBOClass.GetPropertyValue(roomSet, "房间名", doc)
        Dim sTpIds As String = RevitDBOClass.GetPropertyValue(roomSet, "天棚", doc)
        Dim sLdmIds As String = RevitDBOClass.GetPropertyValue(roomSet, "楼地面", doc)
        Dim sTjxIds As String = RevitDBOClass.GetPropertyValue(roomSet, "踢脚线", doc)
        Dim sNqmId As String = RevitDBOClass.GetPropertyValue(roomSet, "内墙面", doc)
        Dim sQqId As String = RevitDBOClass.GetPropertyValue(roomSet, "墙裙", doc)
        Dim sfCreate As String = RevitDBOClass.GetPropertyValue(roomSet, "房间设置", doc)

        Dim sRoomNames As String() = sNames.Split(";")
        If sRoomNames.Count = 0 Then
            Return roomDataCol
        End If
        Dim sTpIdNews As String() = sTpIds.Split(";")
        Dim sLdmIdNews As String() = sLdmIds.Split(";")
        Dim sTjxIdNews As String() = sTjxIds.Split(";")
        Dim sNqmIdNews As String() = sNqmId.Split(";")
        Dim sQqIdNews As String() = sQqId.Split(";")
        Dim Flags As String() = sfCreate.Split(";")
        Dim sType As String = ""
        For i = 0 To sRoomNames.Count - 1
            Dim roomData As New RoomSettingData
            ' An empty name is skipped. Splitting an empty 房间名 value gives exactly one empty
            ' entry, so that case yields an empty collection.
            If sRoomNames(i) = "" Then
                Continue For
            End If
            roomData.Name = sRoomNames(i)
            sType = "天棚"
            ' "0" marks an unset slot. Any other entry is parsed with CInt as an integer id. The
            ' id is kept only if the element exists and its 构件类型 equals "天棚". For example, "123"
            ' is kept only when element 123 is a 天棚 component.
            If sTpIdNews(i) = "0" Then
                roomData.TpId = Nothing
            Else
                roomData.TpId = New ElementId(CInt(sTpIdNews(i)))
                Dim el = doc.GetElement(roomData.TpId)
                If el Is Nothing OrElse Not sType.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                    roomData.TpId = Nothing
                End If
            End If

            sType = "楼地面"
            If sLdmIdNews(i) = "0" Then
                roomData.LdmId = Nothing
            Else
                roomData.LdmId = New ElementId(CInt(sLdmIdNews(i)))
                Dim el = doc.GetElement(roomData.LdmId)
                If el Is Nothing OrElse Not sType.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                    roomData.LdmId = Nothing
                End If
            End If

            sType = "踢脚线"
            If sTjxIdNews(i) = "0" Then
                roomData.TjxId = Nothing
            Else
                roomData.TjxId = New ElementId(CInt(sTjxIdNews(i)))
                Dim el = doc.GetElement(roomData.TjxId)
                If el Is Nothing OrElse Not sType.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                    roomData.TjxId = Nothing
                End If
            End If
            sType = "内墙面"
            If sNqmIdNews(i) = "0" Then
                roomData.NqmIds.Clear()
            Else
                ' One room's entry can hold several ids separated by ",". Each id is checked on
                ' its own, and a bad one is dropped without affecting the others. For example,
                ' "12,34" with element 34 missing gives NqmIds = [12].
                Dim sNqmIds As String() = sNqmIdNews(i).Split(",")
                For Each sId In sNqmIds
                    Dim id = New ElementId(CInt(sId))
                    Dim el = doc.GetElement(id)
                    If el Is Nothing OrElse Not sType.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                        Continue For
                    End If
                    roomData.NqmIds.Add(id)
                Next
            End If
            sType = "墙裙"
            If sQqIdNews(i) = "0" Then
                roomData.QqIds.Clear()
            Else
                Dim sQqIds As String() = sQqIdNews(i).Split(",")
                For Each sId In sQqIds
                    Dim id = New ElementId(CInt(sId))
                    Dim el = doc.GetElement(id)
                    If el Is Nothing OrElse Not sType.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                        Continue For
                    End If
                    roomData.QqIds.Add(id)
                Next
            End If
            ' The flags are applied only when their count matches the names exactly. Otherwise
            ' bCreate keeps its default "0", which also covers older data that has no 房间设置 value.
            If Not Flags Is Nothing AndAlso Flags.Count = sRoomNames.Count Then
                roomData.bCreate = Flags(i)
            End If
            ' The room name is the collection key. A duplicate name in the stored data makes
            ' Collection.Add throw an ArgumentException.
            roomDataCol.Add(roomData, roomData.Name)
        Next
        Return roomDataCol
    End Function
    ''' <summary>
    ''' 保存房间配置
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="roomDataCol"></param>
    Public Shared Sub SaveRoomSet(ByVal doc As Document, ByVal roomDataCol As Collection)
        ' Returns on a missing or empty collection, so the stored settings are never overwritten
        ' with nothing.
        If roomDataCol Is Nothing OrElse roomDataCol.Count = 0 Then
            Return
        End If
        Dim Els = GetRevitElementClass.GetElementType(doc, "房间设置")
        Dim roomSet As TextNoteType = Nothing
        ' Does nothing if the settings type is absent. Unlike ReadRoomSet, this method does not
        ' create it.
        If Els.Count = 0 Then
            Return
        Else
            roomSet = Els(0)
        End If
        Dim sNames As String = ""
        Dim sTpIds As String = ""
        Dim sLdmIds As String = ""
        Dim sTjxIds As String = ""
        Dim sNqmId As String = ""
        Dim sQqId As String = ""

        Dim i As Integer = 0
        Dim sFlag As String = ""
        For Each rd As RoomSettingData In roomDataCol
            ' A separator is added before every room except the first. This keeps all seven
            ' strings aligned by position, which ReadRoomSet depends on.
            If i <> 0 Then
                sNames &= ";"
                sTpIds &= ";"
                sLdmIds &= ";"
                sTjxIds &= ";"
                sNqmId &= ";"
                sQqId &= ";"
                sFlag &= ";"
            End If
            sFlag &= rd.bCreate
            sNames &= rd.Name
            ' Unset ids are written as "0", the sentinel ReadRoomSet treats as empty.
            ' ElementId.ToString gives the integer value, which CInt parses back.
            If (rd.TpId IsNot Nothing) Then
                sTpIds &= rd.TpId.ToString
            Else
                sTpIds &= "0"
            End If
            If (rd.LdmId IsNot Nothing) Then
                sLdmIds &= rd.LdmId.ToString
            Else
                sLdmIds &= "0"
            End If
            If (rd.TjxId IsNot Nothing) Then
                sTjxIds &= rd.TjxId.ToString
            Else
                sTjxIds &= "0"
            End If
            ' Ids in a list are joined with "," inside the room's entry, and an empty list becomes
            ' "0". For example, rooms with [12,34] and [] give "12,34;0".
            If rd.NqmIds IsNot Nothing AndAlso rd.NqmIds.Count <> 0 Then
                Dim sNqmIds As String = ""
                For ik = 0 To rd.NqmIds.Count - 1
                    sNqmIds &= rd.NqmIds(ik).ToString()
                    If ik <> rd.NqmIds.Count - 1 Then
                        sNqmIds &= ","
                    End If
                Next
                sNqmId &= sNqmIds
            Else
                sNqmId &= "0"
            End If

            If rd.QqIds IsNot Nothing AndAlso rd.QqIds.Count <> 0 Then
                Dim sQqIds As String = ""
                For ik = 0 To rd.QqIds.Count - 1
                    sQqIds &= rd.QqIds(ik).ToString()
                    If ik <> rd.QqIds.Count - 1 Then
                        sQqIds &= ","
                    End If
                Next
                sQqId &= sQqIds
            Else
                sQqId &= "0"
            End If
            i += 1
        Next
        ' The properties are written only after every string is built. SetPropertyValue changes
        ' the element, so the caller needs an open transaction.
        RevitDBOClass.SetPropertyValue(roomSet, "房间名", sNames, doc)
        RevitDBOClass.SetPropertyValue(roomSet, "天棚", sTpIds, doc)
        RevitDBOClass.SetPropertyValue(roomSet, "楼地面", sLdmIds, doc)
        RevitDBOClass.SetPropertyValue(roomSet, "踢脚线", sTjxIds, doc)
        RevitDBOClass.SetPropertyValue(roomSet, "内墙面", sNqmId, doc)
        RevitDBOClass.SetPropertyValue(roomSet, "墙裙", sQqId, doc)
        RevitDBOClass.SetPropertyValue(roomSet, "房间设置", sFlag, doc)
    End Sub

    Public Shared Function ReadRoomSetting(ByVal doc As Document, ByVal roomTypes As List(Of String)) As Collection
        ' Strips the last extension from the document title, so "Tower.rvt" becomes "Tower". This
        ' name selects the per-document folder.
        Dim sTitle As String = doc.Title
        Dim index = sTitle.LastIndexOf(".")
        If index <> -1 Then
            sTitle = sTitle.Substring(0, index)
        End If
        ' The file sits at <assembly folder>\Users\<title>\AutoRoom.xml. XmlDocument.Load throws
        ' if the file is missing or malformed, so callers must handle that.
        Dim xmlFile = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Users\" & sTitle & "\AutoRoom.xml"
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(xmlFile)
        If xmlDoc Is Nothing Then
            Return Nothing
        End If

        Dim root = xmlDoc.DocumentElement()
        ' GetElementsByTagName finds Group elements at any depth under the root, not just direct
        ' children.
        Dim xmlGorups = root.GetElementsByTagName("Group")
        If xmlGorups Is Nothing Then
            Return Nothing
        End If
        Dim roomSettingDatas As New Collection
        For i = 0 To xmlGorups.Count - 1
            Dim roomData As New RoomSettingData
            Dim item = xmlGorups.Item(i)
            roomData.Name = item.Attributes.GetNamedItem("Name").InnerText
            ' Groups whose Name is not in roomTypes are skipped, so the result holds only the
            ' requested room types.
            If Not roomTypes.Contains(roomData.Name) Then
                Continue For
            End If
            For j = 0 To item.ChildNodes.Count - 1
                ' Every child of a Group must be an element. A text or comment node would make
                ' DirectCast throw.
                Dim elem = DirectCast(item.ChildNodes(j), XmlElement)
                ' GetAttribute returns "" for a missing attribute, so an absent Value counts the
                ' same as an empty one.
                Dim sElemName As String = elem.GetAttribute("Name")
                Dim sValue As String = elem.GetAttribute("Value")
                Select Case sElemName
                    Case "天棚"
                        If sValue IsNot Nothing AndAlso sValue <> "" Then
                            roomData.TpId = New ElementId(CInt(sValue))
                            Dim el = doc.GetElement(roomData.TpId)
                            ' The Object's own Name doubles as the expected 构件类型. A mismatched or
                            ' missing element leaves the slot unset.
                            If el Is Nothing OrElse Not sElemName.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                                roomData.TpId = Nothing
                            End If
                        End If
                    Case "楼地面"
                        If sValue IsNot Nothing AndAlso sValue <> "" Then
                            roomData.LdmId = New ElementId(CInt(sValue))
                            Dim el = doc.GetElement(roomData.LdmId)
                            If el Is Nothing OrElse Not sElemName.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                                roomData.LdmId = Nothing
                            End If
                        End If
                    Case "踢脚线"
                        If sValue IsNot Nothing AndAlso sValue <> "" Then
                            roomData.TjxId = New ElementId(CInt(sValue))
                            Dim el = doc.GetElement(roomData.TjxId)
                            If el Is Nothing OrElse Not sElemName.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                                roomData.TjxId = Nothing
                            End If
                        End If
                    Case "内墙面"
                        If sValue IsNot Nothing AndAlso sValue <> "" Then
                            ' In the XML form several ids are separated by ";", unlike the ","
                            ' used inside an entry of the document-stored form.
                            Dim sValues As String() = sValue.Split(";")
                            For Each str As String In sValues
                                Dim id = New ElementId(CInt(str))
                                Dim el = doc.GetElement(id)
                                If el Is Nothing OrElse Not sElemName.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                                    Continue For
                                End If
                                roomData.NqmIds.Add(id)
                            Next
                        End If
                    Case "墙裙"
                        If sValue IsNot Nothing AndAlso sValue <> "" Then
                            Dim sValues As String() = sValue.Split(";")
                            For Each str As String In sValues
                                Dim id = New ElementId(CInt(str))
                                Dim el = doc.GetElement(id)
                                If el Is Nothing OrElse Not sElemName.Equals(RevitDBOClass.GetPropertyValue(el, "构件类型", doc)) Then
                                    Continue For
                                End If
                                roomData.QqIds.Add(id)
                            Next
                        End If
                End Select
            Next
            ' bCreate is not stored in the XML, so rooms read here keep "0". A duplicate Group
            ' name throws when added to the collection.
            roomSettingDatas.Add(roomData, roomData.Name)
        Next
        Return roomSettingDatas
    End Function

    Public Shared Sub SaveRoomSetting(ByVal doc As Document, ByVal roomDataCol As Collection)
        If roomDataCol Is Nothing OrElse roomDataCol.Count = 0 Then
            Return
        End If

        Dim sTitle As String = doc.Title
        Dim index = sTitle.LastIndexOf(".")
        If index <> -1 Then
            sTitle = sTitle.Substring(0, index)
        End If
        Dim xmlFile = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Users\" & sTitle & "\AutoRoom.xml"
        Dim xmlDoc As New XmlDocument
        ' The file must already exist. This method rewrites the file's content but cannot create
        ' it.
        xmlDoc.Load(xmlFile)
        If xmlDoc Is Nothing Then
            Return
        End If

        Dim root = xmlDoc.DocumentElement()
        ' XmlElement.RemoveAll clears both the root's children and its attributes. Only the root
        ' element's name survives into the rebuilt file.
        root.RemoveAll()
        For Each rd As RoomSettingData In roomDataCol
            Dim xmlGroup = xmlDoc.CreateElement("Group")
            xmlGroup.SetAttribute("Name", rd.Name)

            ' Each Group gets five Object children in a fixed order. An unset slot is written with
            ' Value "", which ReadRoomSetting reads back as empty.
            Dim xmlObject = xmlDoc.CreateElement("Object")
            xmlObject.SetAttribute("Name", "天棚")
            If (rd.TpId IsNot Nothing) Then
                xmlObject.SetAttribute("Value", rd.TpId.ToString)
            Else
                xmlObject.SetAttribute("Value", "")
            End If

            Dim xmlObject2 = xmlDoc.CreateElement("Object")
            xmlObject2.SetAttribute("Name", "楼地面")
            If (rd.LdmId IsNot Nothing) Then
                xmlObject2.SetAttribute("Value", rd.LdmId.ToString)
            Else
                xmlObject2.SetAttribute("Value", "")
            End If

            Dim xmlObject3 = xmlDoc.CreateElement("Object")
            xmlObject3.SetAttribute("Name", "踢脚线")
            If (rd.TjxId IsNot Nothing) Then
                xmlObject3.SetAttribute("Value", rd.TjxId.ToString)
            Else
                xmlObject3.SetAttribute("Value", "")
            End If

            Dim xmlObject4 = xmlDoc.CreateElement("Object")
            xmlObject4.SetAttribute("Name", "内墙面")
            If rd.NqmIds IsNot Nothing AndAlso rd.NqmIds.Count <> 0 Then
                Dim sNqmIds As String = ""
                For ik = 0 To rd.NqmIds.Count - 1
                    sNqmIds &= rd.NqmIds(ik).ToString()
                    If ik <> rd.NqmIds.Count - 1 Then
                        sNqmIds &= ";"
                    End If
                Next
                xmlObject4.SetAttribute("Value", sNqmIds)
            Else
                xmlObject4.SetAttribute("Value", "")
            End If

            Dim xmlObject5 = xmlDoc.CreateElement("Object")
            xmlObject5.SetAttribute("Name", "墙裙")
            ' An empty QqIds list also produces "", the same result as the Else branch.
            If rd.QqIds IsNot Nothing Then
                Dim sQqIds As String = ""
                For ik = 0 To rd.QqIds.Count - 1
                    sQqIds &= rd.QqIds(ik).ToString()
                    If ik <> rd.QqIds.Count - 1 Then
                        sQqIds &= ";"
                    End If
                Next
                xmlObject5.SetAttribute("Value", sQqIds)
            Else
                xmlObject5.SetAttribute("Value", "")
            End If

            xmlGroup.AppendChild(xmlObject)
            xmlGroup.AppendChild(xmlObject2)
            xmlGroup.AppendChild(xmlObject3)
            xmlGroup.AppendChild(xmlObject4)
            xmlGroup.AppendChild(xmlObject5)
            xmlDoc.DocumentElement.AppendChild(xmlGroup)
        Next
        ' Overwrites AutoRoom.xml in place with one Group per room, in the collection's order.
        xmlDoc.Save(xmlFile)
    End Sub

End Class

''' <summary>
''' Holds one room's settings. Single-id slots are Nothing when unset. The list slots start empty
''' and only receive ids that passed the 构件类型 check.
''' </summary>
Public Class RoomSettingData
    Public Name As String = Nothing
    Public TpId As ElementId = Nothing
    Public LdmId As ElementId = Nothing
    Public TjxId As ElementId = Nothing
    Public NqmIds As New List(Of ElementId)
    Public QqIds As New List(Of ElementId)
    ''' <summary>
    ''' Stored as a string and round-tripped only through the 房间设置 property of the document-stored
    ''' form.
    ''' </summary>
    Public bCreate As String = "0"

End Class
