' Supplies the control for an IFExcutePro property: a CivilWallEditForm is initialised from the
' property item's base name, caption and OtherValue, loaded into Panel1, and Panel1 is returned.
Imports DataStructureLib
Imports MxDrawFunction
Imports RebarEngine
Imports RebarEngine.Calculate

Public Class RFQ_GJZSForm
    Implements IFExcutePro

    Public Function GetControl(ExProInfo As ExcuteProInfo) As Control Implements IFExcutePro.GetControl
        Dim ProInfo As PropertyItemData = ExProInfo.Pro

        Dim pnl As New CivilWallEditForm()
        pnl.Init(ExProInfo.CBase.Name, ProInfo.GetCaption, ProInfo.OtherValue)
        pnl.LoadPnl(Me.Panel1)

        Return Me.Panel1
    End Function


End Class
