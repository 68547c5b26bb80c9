Imports CommonLib
Imports NUnit.Framework

''' <summary>
''' 清单规则配置 (ApplyBillRuleFrm, 014's BillRuleSetClass) and 特征规则套用 (ZdytemplateFrm, 014's TemplateClass) as their
''' commands open them once the licence check has passed, on the configuration the add-in ships beside CommonLib.dll:
''' no component type, feature, library bill, keyword or calculation item is listed in it, so the windows open with
''' only the type that the code adds itself (钢筋) and the two kinds of bill.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ShippedRuleConfigTests
    <Test>
    Public Sub BillRuleWindowOpensOnTheShippedConfiguration()
        Using project As New BillRuleProject(False), frm As New ApplyBillRuleFrm()
            frm.g_db = project.Db
            frm.IsAz = False
            frm.Show()
            Application.DoEvents()
            ' (set once the window has read its files)
            Assert.That(ApplyBillRuleFrm.IsOpen, [Is].True)
            Assert.That(frm.ricboSpecialty.Items.Cast(Of Object)().Select(Function(o) o.ToString()), [Is].EqualTo({"", "钢筋"}))
            Assert.That(frm.ricboBill.Items.Cast(Of Object)().Select(Function(o) o.ToString()), [Is].EqualTo({"分部分项", "措施项目"}))
            Assert.That(frm.lisBillRuleData, [Is].Empty)
            Using New MessageBoxWatcher()
                Using New ModalFormDriver(Of TipMessageFrm)(Sub(f) f.btnApply.PerformClick())
                    frm.Close()
                End Using
            End Using
        End Using
    End Sub

    <Test>
    Public Sub TemplateWindowOpensOnTheShippedConfiguration()
        Using project As New BillRuleProject(False), frm As New ZdytemplateFrm()
            SqlDbOperating.SqlPublicModule.g_db = project.Db
            Try
                frm.g_db = project.Db
                frm.IsAz = False
                frm.Show()
                Application.DoEvents()
                Assert.That(ZdytemplateFrm.IsOpen, [Is].True)
                Assert.That(frm.treeCxTypes.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Select(Function(n) CStr(n.GetValue(0))), [Is].EqualTo({"钢筋"}))
                Assert.That(frm.cbxQingdan.Items.Cast(Of Object)().Select(Function(o) o.ToString()), [Is].EqualTo({"分部分项", "措施项目"}))
                frm.Close()
            Finally
                SqlDbOperating.SqlPublicModule.g_db = Nothing
            End Try
        End Using
    End Sub
End Class
