' A minimal NUnit fixture with an empty setup and one test that always passes.
Imports NUnit.Framework


<TestFixture()> _
Public Class SampleTest

    <SetUp()> _
    Public Sub SetUp()
    End Sub

    <Test()> _
    Public Sub Test()
        Assert.IsTrue(True)
    End Sub

End Class
