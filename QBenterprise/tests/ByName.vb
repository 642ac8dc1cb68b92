Imports Xunit.Abstractions
Imports Xunit.Sdk

''' <summary>Runs the program's tests in name order, since they share one running program.</summary>
Public Class ByName
    Implements ITestCaseOrderer
    Public Function OrderTestCases(Of TTestCase As ITestCase)(testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(t) t.TestMethod.Method.Name, StringComparer.Ordinal)
    End Function
End Class
