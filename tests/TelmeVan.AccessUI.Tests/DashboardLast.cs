using System.Collections.Generic;
using System.Linq;
using Xunit.Abstractions;
using Xunit.Sdk;

namespace TelmeVan.AccessUI.Tests
{
    /// <summary>
    /// Runs the tests in reverse name order, so the main window's test (the dashboard's web
    /// browser keeps Mono's message loop from running the message-box timer afterwards) comes
    /// after the properties dialogs' test.
    /// </summary>
    public class DashboardLast : ITestCaseOrderer
    {
        public IEnumerable<TTestCase> OrderTestCases<TTestCase>(IEnumerable<TTestCase> testCases) where TTestCase : ITestCase
        {
            return testCases.OrderByDescending(testCase => testCase.TestMethod.Method.Name);
        }
    }
}
