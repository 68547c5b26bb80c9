Imports NUnit.Framework
Imports RegexLib

Namespace RebarControlsTests

    ''' <summary>
    ''' The input checks and rebar-notation readers (RegexLib) that the rebar settings pages of 026 (NodeForm,
    ''' NodeSetViewForm, remarkdlg, HookSettingForm) and the rebar forms and calculations of 027, 028, 031 and 069 rest on.
    ''' </summary>
    <TestFixture>
    Public Class RegexLibRuleTests

        ''' <summary>
        ''' A node setting carries its check as "hint&amp;method&amp;explain&amp;flag": a rule or pattern, a range, and the
        ''' message shown when the value fails (NodeForm/NodeSetViewForm show it and put the old value back).
        ''' </summary>
        <Test>
        Public Sub ANodeSettingIsCheckedByItsRuleAndRangeAndFailsWithItsExplanation()
            Dim condition As String = "IsNotNegativeNum&0-500&保护层厚度为0到500的数&前"
            Dim prompt As String = ""
            Assert.That(RegexClass.NodeVerify("25", condition, "柱", "BHC", prompt), [Is].True)
            Assert.That(RegexClass.NodeVerify("500", condition, "柱", "BHC", prompt), [Is].True, "the range holds its ends")
            Assert.That(prompt, [Is].Empty)

            Assert.That(RegexClass.NodeVerify("501", condition, "柱", "BHC", prompt), [Is].False, "above the range")
            Assert.That(prompt, [Is].EqualTo("保护层厚度为0到500的数"))
            prompt = ""
            Assert.That(RegexClass.NodeVerify("2c", condition, "柱", "BHC", prompt), [Is].False, "not a number")
            Assert.That(prompt, [Is].EqualTo("保护层厚度为0到500的数"))

            prompt = ""
            Assert.That(RegexClass.NodeVerify("x", "^\d+$&&&", "柱", "BHC", prompt), [Is].False, "a pattern as the hint")
            Assert.That(prompt, [Is].Not.Empty, "a setting without explanation still gets a message")
            Assert.That(RegexClass.VerifyInput("0"), [Is].False, "no hint: a positive whole number")
            Assert.That(RegexClass.VerifyInput("12"), [Is].True)
        End Sub

        ''' <summary>
        ''' HookSettingForm checks each "+"-part of a hook length against its patterns (whole number, number*d, pzd), and
        ''' the diaphragm-wall forms check "IsPositiveNum"/"IsNotNegativeNum" by name.
        ''' </summary>
        <Test>
        Public Sub HookLengthPartsAndNamedNumberChecks()
            Dim times As String = "^((([1-9]\d*)|([1-9]\d*\.\d*|0\.\d*[1-9]\d*))(\*))*d$"
            Assert.That(RegexClass.CheckValue("^([1-9]\d*)$", "75"), [Is].True)
            Assert.That(RegexClass.CheckValue("^([1-9]\d*)$", "0"), [Is].False)
            Assert.That(RegexClass.CheckValue(times, "1.5*d"), [Is].True)
            Assert.That(RegexClass.CheckValue(times, "d"), [Is].True)
            Assert.That(RegexClass.CheckValue(times, "d*5"), [Is].False)
            Assert.That(RegexClass.CheckValue("^pzd$", "pzd"), [Is].True)

            Assert.That(RegexClass.CheckValue("IsPositiveNum", "0.5"), [Is].True)
            Assert.That(RegexClass.CheckValue("IsPositiveNum", "0"), [Is].False)
            Assert.That(RegexClass.CheckValue("IsNotNegativeNum", "0"), [Is].True)
            Assert.That(RegexClass.CheckValue("IsNotNegativeNum", "-1"), [Is].False)
            Assert.That(RegexClass.CheckValue("PositiveInteger", "3.5"), [Is].False)
        End Sub

        ''' <summary>
        ''' Rebar entries checked by the name of their rule (069's column tables, 031's beam and slab forms), with the
        ''' rule's message on failure; a name with no rule checks nothing, a key that is a pattern is matched as one.
        ''' </summary>
        <Test>
        Public Sub RebarEntriesAreCheckedByTheirNamedRule()
            Dim msg As String = ""
            Assert.That(RegexClass.Verify("箍筋", "A8@100/200(2)", msg), [Is].True)
            Assert.That(RegexClass.Verify("箍筋", "13C10@150/200(4)", msg), [Is].True)
            Assert.That(RegexClass.Verify("箍筋", "A8-100", msg), [Is].False)
            Assert.That(msg, [Is].Not.Empty)
            Assert.That(RegexClass.Verify("角筋1", "4C25"), [Is].True)
            Assert.That(RegexClass.Verify("角筋1", "4C25+8C22"), [Is].True)
            Assert.That(RegexClass.Verify("角筋1", "C25"), [Is].False, "no count")
            Assert.That(RegexClass.Verify("上部通长筋", "2C25+(2C12)"), [Is].True)
            Assert.That(RegexClass.Verify("腰筋", "G4C12"), [Is].True)
            Assert.That(RegexClass.Verify("腰筋", "4C12"), [Is].False, "G or N in front")
            Assert.That(RegexClass.Verify("^\d+-\d+$", "3-5"), [Is].True, "a pattern key")
            Assert.That(RegexClass.Verify("^\d+-\d+$", "3"), [Is].False)
            Assert.That(CommonFunction.NewVerifyGirderSteel("6C25 4/2", "Centersteel", False), [Is].True)
            Assert.That(CommonFunction.NewVerifyGirderSteel("6C25 4/", "Bottomsteel", False), [Is].False)
        End Sub

        ''' <summary>
        ''' The readers of rebar entries: the bar count of a column's corner and side bars (069), and a tie bar's grade,
        ''' diameter and spacings (028 CalFence.GetLJInfo); an empty entry gives no count.
        ''' </summary>
        <Test>
        Public Sub RebarEntriesAreReadIntoCountGradeDiameterAndSpacing()
            Dim bars = RegexClass.GetRebarParam("4C25+8C22")
            Assert.That(bars("GS"), [Is].EqualTo("12"))
            Assert.That(bars("DJ"), [Is].EqualTo("C"))
            Assert.That(bars("ZJ"), [Is].EqualTo("25"))
            Assert.That(RegexClass.GetRebarParam("").ContainsKey("GS"), [Is].False)
            Assert.That(RegexClass.GetRebarParam("C25").ContainsKey("GS"), [Is].False)

            Dim tie As Collection = RegexClass.QLJJRebarParam("A6@600*400")
            Assert.That(tie("LB"), [Is].EqualTo("A"))
            Assert.That(tie("ZJ"), [Is].EqualTo("6"))
            Assert.That(tie("JM"), [Is].EqualTo("600"))
            Assert.That(tie("FJM"), [Is].EqualTo("400"))
            Assert.That(RegexClass.QLJJRebarParam("A6").Contains("JM"), [Is].False)

            Dim hook = RegexClass.GetGirderDjParam("10*12")
            Assert.That(hook("Gjkj"), [Is].EqualTo("10"))
            Assert.That(hook("Cksl"), [Is].EqualTo("12"))
            Assert.That(RegexClass.GetGirderDjParam("2C18")("根数"), [Is].EqualTo("2"))
        End Sub
    End Class
End Namespace
