' Reads the document's Revit levels into LevelDefinition lists and runs the modal floor-setup
' dialog that edits them. LevelRead fills two caller-supplied lists. Every level is merged into
' the first by rounded elevation and name. Levels with a non-empty "楼层编号" parameter are also
' copied, with their material parameters, into the second. FloorNewTips fills fresh lists this
' way, gives the same list instances to a FloorForm and its hosted NewFloorSetUserCtrl, and
' reports whether the dialog closed with OK.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Namespace NewUserControlProjectGongJinag
Partial Public Class PromptWindow
    ''' <summary>
    ''' Both lists are appended to and never cleared, so entries the caller already put in
    ''' existinglevels take part in the name/elevation matching below.
    ''' </summary>
    Public Shared Sub LevelRead(ByRef existinglevels As List(Of LevelDefinition), ByRef existingFloorlevels As List(Of LevelDefinition), ByVal doc As Document)
        Dim existinglevel As LevelDefinition



        Dim ID As Integer



        Dim lvlCollector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Level))
        For Each levelE As Element In lvlCollector
            Dim level As Autodesk.Revit.DB.Level = levelE
            ' Nothing or an empty string means the level is not a numbered floor: it gets no
            ' detailed record but still goes into existinglevels below.
            Dim levelNum = RevitDBOClass.GetPropertyValue(levelE, "楼层编号", doc)

            If levelNum IsNot Nothing Then
                If levelNum.Length > 0 Then

                    Dim existinglevelFloor As New LevelDefinition

                    ' Level.Elevation is in feet, and multiplying by 0.3048 gives metres, rounded
                    ' to 3 places, e.g. 10.5 ft becomes 3.2004 and then 3.2. The duplicate check
                    ' below compares these rounded values.
                    existinglevelFloor.mElevation = Math.Round(level.Elevation * 0.3048, 3)
                    existinglevelFloor.mName = level.Name
                    existinglevelFloor.mExisting = True
                    existinglevelFloor.mElementId = level.Id

                    existinglevelFloor.Number = levelNum

                    ' Material grades for each member kind are copied as returned from the
                    ' same-named level parameters.
                    existinglevelFloor.KJZTQDDJ = RevitDBOClass.GetPropertyValue(levelE, "框架柱砼强度等级", doc)
                    existinglevelFloor.KJZTLX = RevitDBOClass.GetPropertyValue(levelE, "框架柱砼类型", doc)
                    existinglevelFloor.KJZKSDJ = RevitDBOClass.GetPropertyValue(levelE, "框架柱抗渗等级", doc)

                    existinglevelFloor.TQTQDDJ = RevitDBOClass.GetPropertyValue(levelE, "砼墙砼强度等级", doc)
                    existinglevelFloor.TQTLX = RevitDBOClass.GetPropertyValue(levelE, "砼墙砼类型", doc)
                    existinglevelFloor.TQMSX = RevitDBOClass.GetPropertyValue(levelE, "砼墙密实性", doc)
                    existinglevelFloor.TQKSDJ = RevitDBOClass.GetPropertyValue(levelE, "砼墙抗渗等级", doc)


                    existinglevelFloor.RFQTQDDJ = RevitDBOClass.GetPropertyValue(levelE, "人防墙砼强度等级", doc)
                    existinglevelFloor.RFQTLX = RevitDBOClass.GetPropertyValue(levelE, "人防墙砼类型", doc)
                    existinglevelFloor.RFQMSX = RevitDBOClass.GetPropertyValue(levelE, "人防墙密实性", doc)
                    existinglevelFloor.RFQKSDJ = RevitDBOClass.GetPropertyValue(levelE, "人防墙抗渗等级", doc)

                    existinglevelFloor.LTQDDJ = RevitDBOClass.GetPropertyValue(levelE, "梁砼强度等级", doc)
                    existinglevelFloor.LTLX = RevitDBOClass.GetPropertyValue(levelE, "梁砼类型", doc)
                    existinglevelFloor.LMSX = RevitDBOClass.GetPropertyValue(levelE, "梁密实性", doc)
                    existinglevelFloor.LKSDJ = RevitDBOClass.GetPropertyValue(levelE, "梁抗渗等级", doc)

                    existinglevelFloor.FloorTQDDJ = RevitDBOClass.GetPropertyValue(levelE, "板砼强度等级", doc)
                    existinglevelFloor.FloorTLX = RevitDBOClass.GetPropertyValue(levelE, "板砼类型", doc)
                    existinglevelFloor.FloorMSX = RevitDBOClass.GetPropertyValue(levelE, "板密实性", doc)
                    existinglevelFloor.FloorKSDJ = RevitDBOClass.GetPropertyValue(levelE, "板抗渗等级", doc)

                    existinglevelFloor.LtTQDDJ = RevitDBOClass.GetPropertyValue(levelE, "楼梯砼强度等级", doc)
                    existinglevelFloor.LtTLX = RevitDBOClass.GetPropertyValue(levelE, "楼梯砼类型", doc)
                    existinglevelFloor.LtMSX = RevitDBOClass.GetPropertyValue(levelE, "楼梯密实性", doc)
                    existinglevelFloor.LtKSDJ = RevitDBOClass.GetPropertyValue(levelE, "楼抗渗等级", doc)


                    existinglevelFloor.ZQQTCZ = RevitDBOClass.GetPropertyValue(levelE, "砖墙砌体材质", doc)
                    existinglevelFloor.ZQSJQD = RevitDBOClass.GetPropertyValue(levelE, "砖墙砂浆强度", doc)
                    existinglevelFloor.ZZQTCZ = RevitDBOClass.GetPropertyValue(levelE, "砖柱砌体材质", doc)
                    existinglevelFloor.ZZSJQD = RevitDBOClass.GetPropertyValue(levelE, "砖柱砂浆强度", doc)
                    existinglevelFloor.TJQTCZ = RevitDBOClass.GetPropertyValue(levelE, "条基砌体材质", doc)
                    existinglevelFloor.TJSJQD = RevitDBOClass.GetPropertyValue(levelE, "条基砂浆强度", doc)

                    existinglevelFloor.FloorType = RevitDBOClass.GetPropertyValue(levelE, "楼层类型", doc)
                    existingFloorlevels.Add(existinglevelFloor)


                End If

            End If


            existinglevel = New LevelDefinition
            existinglevel.mElevation = Math.Round(level.Elevation * 0.3048, 3)
            existinglevel.mName = level.Name
            existinglevel.mExisting = True
            existinglevel.mElementId = level.Id
            ' ID counts entries already in existinglevels with the same rounded elevation and
            ' name; zero means the level is new and is appended.
            ID = 0
            For n = 0 To existinglevels.Count - 1
                If existinglevels(n).mElevation = existinglevel.mElevation And existinglevels(n).mName = existinglevel.mName Then
                    ' A non-null number, even an empty one, replaces the first match, which moves
                    ' that entry to the end of the list. Exit For matters because RemoveAt shifts
                    ' later indices. Without a number, matches are only counted and the old entry
                    ' stays.
                    If levelNum IsNot Nothing Then
                        existinglevels.RemoveAt(n)
                        existinglevels.Add(existinglevel)
                        ID += 1
                        Exit For
                    Else
                        ID += 1
                    End If
                End If
            Next

            If ID = 0 Then
                existinglevels.Add(existinglevel)
            End If


        Next

        Dim newfloor = New NewFloorSetUserCtrl
        ' When no level has a floor number, BiaoGaoLevelBind is called on a NewFloorSetUserCtrl
        ' created here.
        If existingFloorlevels.Count = 0 Then
            newfloor.BiaoGaoLevelBind()


        End If
    End Sub
    ''' <summary>
    ''' Shows str in a message box titled "提示" unless it is empty, then returns the floor dialog's
    ''' result.
    ''' </summary>
    Public Shared Function FloorTips(ByVal doc As Document, Optional ByVal str As String = "未进行楼层设置，请先进行楼层设置。") As Boolean
        If str <> "" Then
            MsgBox(str, , "提示")
        End If
        Return FloorNewTips(doc)
    End Function


    Public Shared Function FloorNewTips(ByVal doc As Document) As Boolean
        Dim fm = New FloorForm
        Dim newfloor = New NewFloorSetUserCtrl
        Dim existinglevels = New List(Of LevelDefinition)
        Dim existingFloorlevels = New List(Of LevelDefinition)
        LevelRead(existinglevels, existingFloorlevels, doc)
        newfloor.doc = doc
        fm.doc = doc
        ' The form and the control hold the same list objects, so edits made through either are
        ' visible to the other.
        newfloor.existinglevels = existinglevels
        newfloor.existingFloorlevels = existingFloorlevels
        fm.existinglevels = existinglevels
        fm.existingFloorlevels = existingFloorlevels

        fm.SplitContainer1.Panel1.Controls.Add(newfloor)


        Dim dlgResult = fm.ShowDialog
        fm.Dispose()
        ' Only OK counts as success; any other way of closing returns False.
        If dlgResult = DialogResult.OK Then

            Return True
        Else


            Return False
        End If



    End Function
End Class
End Namespace
