using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using NUnit.Framework.Api;
using NUnit.Framework.Interfaces;
using NUnit.Framework.Internal;

namespace CsTests
{
    // Minimal in-process NUnit runner (NUnitLite is not served here). Usage: mono CsTests.exe [substring-of-test-name]
    public static class TestMain
    {
        // NUnit redirects Console.Out while a test runs, so report through the real stdout
        private static readonly TextWriter Out = new StreamWriter(Console.OpenStandardOutput()) { AutoFlush = true };

        private sealed class Listener : ITestListener
        {
            public void TestStarted(ITest test) { }
            public void TestFinished(ITestResult r)
            {
                if (r.Test.IsSuite) return;
                var status = r.ResultState.Status;
                var tag = status == TestStatus.Passed ? "PASS" : status == TestStatus.Failed ? "FAIL" : status.ToString().ToUpperInvariant();
                Out.WriteLine(tag + " " + r.FullName);
                if (status == TestStatus.Failed) Out.WriteLine("    " + r.Message.Replace("\n", "\n    "));
                if (status == TestStatus.Failed && r.StackTrace != null) Out.WriteLine("    " + r.StackTrace.Split('\n').FirstOrDefault());
            }
            public void TestOutput(TestOutput output) { Out.Write(output.Text); }
            public void SendMessage(TestMessage message) { }
        }

        private sealed class NameFilter : TestFilter
        {
            private readonly string _part;
            public NameFilter(string part) { _part = part; }
            public override bool Match(ITest test) { return test.FullName.IndexOf(_part, StringComparison.OrdinalIgnoreCase) >= 0; }
            public override TNode AddToXml(TNode parentNode, bool recursive) { return parentNode.AddElement("name-filter", _part); }
        }

        public static int Main(string[] args)
        {
            var runner = new NUnitTestAssemblyRunner(new DefaultTestAssemblyBuilder());
            var loaded = runner.Load(Assembly.GetExecutingAssembly(), new Dictionary<string, object>());
            // --fixtures: list the test classes, one a line, so that a script can run each in a process of its own
            if (args.Length > 0 && args[0] == "--fixtures")
            {
                ListFixtures(loaded);
                return 0;
            }
            ITestFilter filter = args.Length > 0 ? new NameFilter(args[0]) : TestFilter.Empty;
            var result = runner.Run(new Listener(), filter);
            var failed = result.FailCount;
            // errors in OneTimeSetUp etc. show up as a failed suite with no failed test cases
            if (failed == 0 && result.ResultState.Status == TestStatus.Failed)
            {
                Console.WriteLine("SUITE FAILURE: " + result.Message);
                failed = 1;
            }
            Console.WriteLine(result.PassCount + " passed, " + failed + " failed, " + (result.SkipCount + result.InconclusiveCount) + " skipped");
            return failed == 0 ? 0 : 1;
        }

        private static void ListFixtures(ITest test)
        {
            if (test.IsSuite && test.TypeInfo != null && test.Tests.Any(t => !t.IsSuite)) Out.WriteLine(test.FullName + ".");
            foreach (var child in test.Tests) ListFixtures(child);
        }
    }
}
