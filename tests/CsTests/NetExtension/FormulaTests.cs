using NUnit.Framework;
using RaldaZa.NetExtension;
using RaldaZa.NetExtension.ControlEx;
using RaldaZa.NetExtension.DataEx;

namespace CsTests
{
    /// <summary>
    /// Quantity formulas typed by the user (hand-calculation entries, physical-quantity formulas)
    /// are evaluated through StringOperate.CalcSimpleStrValue7/X, which hand them to FormalCount.
    /// </summary>
    [TestFixture]
    public class FormulaTests
    {
        [Test]
        public void FormulaWithBracketsAndRemarksIsEvaluated()
        {
            double value = 0;
            string errMsg = "";
            Assert.IsTrue(StringOperate.CalcSimpleStrValue7("{[2+3]*(4-1)-1}/2【长度】", ref value, ref errMsg), errMsg);
            Assert.AreEqual(7, value, 1e-9);
            // nested remarks are removed whole by CalcSimpleStrValueX
            Assert.IsTrue(StringOperate.CalcSimpleStrValueX("2^3【a【b】】+1", ref value, ref errMsg), errMsg);
            Assert.AreEqual(9, value, 1e-9);
        }

        [Test]
        public void MaxAndMinAreEvaluated()
        {
            double value = 0;
            string errMsg = "";
            Assert.IsTrue(StringOperate.CalcSimpleStrValue7("max(2,3*2)-MIN(4,1,2.5)", ref value, ref errMsg), errMsg);
            Assert.AreEqual(5, value, 1e-9);
        }

        [Test]
        public void BadFormulaFailsWithMessageAndKeepsTheValue()
        {
            double value = 42;
            string errMsg = "";
            Assert.IsFalse(StringOperate.CalcSimpleStrValueX("[2+3*4", ref value, ref errMsg));
            Assert.AreEqual("括号不匹配", errMsg);

            errMsg = "";
            Assert.IsFalse(StringOperate.CalcSimpleStrValue7("(2+3]*4", ref value, ref errMsg));
            Assert.AreEqual("括号不匹配", errMsg);

            errMsg = "";
            Assert.IsFalse(StringOperate.CalcSimpleStrValue7("2+*3", ref value, ref errMsg));
            Assert.IsNotEmpty(errMsg);

            errMsg = "";
            Assert.IsFalse(StringOperate.CalcSimpleStrValue7("5/(2-2)", ref value, ref errMsg));
            Assert.AreEqual("除数不能为零", errMsg);

            Assert.AreEqual(42, value, "a failed evaluation leaves the value as it was");
        }

        [Test]
        public void FormulaTextBoxGivesTheValueOrNaN()
        {
            using (var box = new TextBoxFormula())
            {
                box.Text = "2*(3+1)";
                Assert.AreEqual(8, box.GetFormulaValue(), 1e-9);
                Assert.AreEqual("2*(3+1)", box.Formula);

                box.Text = "2*(3+";
                Assert.IsNaN(box.GetFormulaValue());
                Assert.AreEqual("", box.Formula);

                box.AllowNegative = false;
                box.Text = "1-3";
                Assert.IsNaN(box.GetFormulaValue());
            }
        }
    }

    /// <summary>
    /// Hanger and valve conditions are logic expressions; those with MAX/MIN go to CalcEngine,
    /// the others to DataTable.Compute.
    /// </summary>
    [TestFixture]
    public class LogicExpressionTests
    {
        [Test]
        public void ConditionsWithMaxMinAreEvaluated()
        {
            Assert.IsTrue(StringOperate.CalcLogicExpression("MAX(200,350)>=300"));
            Assert.IsFalse(StringOperate.CalcLogicExpression("min(200,350)>=300"));
            Assert.IsTrue(StringOperate.CalcLogicExpression("MAX(2,3)+1=4"));
            Assert.IsTrue(StringOperate.CalcLogicExpression("MAX(2,3)<>4"));
            Assert.IsTrue(StringOperate.CalcSeriesLogicExpression("MAX(400,250)>320&(400+250)<800|1>2"));
            Assert.IsFalse(StringOperate.CalcSeriesLogicExpression("MIN(400,250)>320&1=1"));
        }

        [Test]
        public void BadConditionIsReportedAsNotEvaluated()
        {
            bool result;
            Assert.IsFalse(StringOperate.CalcLogicExpression("MAX(2,>3", out result));
            Assert.IsFalse(StringOperate.CalcLogicExpression("MIN(2)*/3>1", out result));
            Assert.IsTrue(StringOperate.CalcLogicExpression("'钢管'='钢管'", out result));
            Assert.IsTrue(result);
        }

        [Test]
        public void TextConditionOfASumGroupIsEvaluatedOnTheValue()
        {
            // the group's condition "材质 ≠ 钢管" tested on a component whose 材质 is 铸铁
            bool result;
            string formula = new LogicExpression("CZ", LogicOperatorType.NoEqual, "钢管").GetLogicFormula("铸铁");
            Assert.IsTrue(StringOperate.CalcLogicExpression(formula, out result), formula);
            Assert.IsTrue(result);
            formula = new LogicExpression("CZ", LogicOperatorType.NoEqual, "钢管").GetLogicFormula("钢管");
            Assert.IsTrue(StringOperate.CalcLogicExpression(formula, out result), formula);
            Assert.IsFalse(result);
            formula = new LogicExpression("CZ", LogicOperatorType.Equal, "钢管").GetLogicFormula("钢管");
            Assert.IsTrue(StringOperate.CalcLogicExpression(formula, out result), formula);
            Assert.IsTrue(result);
        }

        [Test]
        public void RuleContainsOnlyNarrowerConditionsAndRefusesDisjointOnes()
        {
            // a quota rule "DN > 100" takes a group "DN > 200" but not "DN < 200"; "名称 包含 管" takes "名称 包含 钢管"
            var rule = new LogicExpression("DN", LogicOperatorType.Greater, "100");
            Assert.IsTrue(rule.Contains(new LogicExpression("DN", LogicOperatorType.Greater, "200")));
            Assert.IsFalse(rule.Contains(new LogicExpression("DN", LogicOperatorType.Less, "200")));
            Assert.IsTrue(new LogicExpression("MC", LogicOperatorType.Contain, "管").Contains(new LogicExpression("MC", LogicOperatorType.Contain, "钢管")));

            // "DN ≤ 50" and "DN > 50" leave no value, "DN ≤ 50" and "DN ≥ 50" leave 50
            string errMsg;
            Assert.IsTrue(new LogicExpression("DN", LogicOperatorType.LessOrEqual, "50").IsConflict("DN", LogicOperatorType.Greater, "50", out errMsg));
            Assert.IsNotEmpty(errMsg);
            Assert.IsTrue(new LogicExpression("DN", LogicOperatorType.GreaterOrEqual, "50").IsConflict("DN", LogicOperatorType.Less, "50", out errMsg));
            Assert.IsFalse(new LogicExpression("DN", LogicOperatorType.LessOrEqual, "50").IsConflict("DN", LogicOperatorType.GreaterOrEqual, "50", out errMsg));
        }
    }
}
