Imports Xunit

Public Class TaskSettingTests
    <Fact>
    Public Sub AnEmptyScanSequenceReloadsTheDefaultTaskGroupWithoutTheForm()
        Dim task = Subform.ExampleTask()
        ' With every step removed, the test expects error 1000082 with no detail, a reload, and a
        ' form that is never shown.
        task.<SCANSEQUENCE>.<Setting>.Remove()
        Dim form = Subform.Show(task)
        Assert.Equal("Error 1000082" & Environment.NewLine, Subform.Errors.ToString())
        Assert.Equal("ReloadDefaultTaskGroup" & Environment.NewLine, Subform.Output.ToString())
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub ADisplayFormValueThatIsNoBooleanRaisesAnError()
        Dim task = Subform.ExampleTask()
        task.<DISPLAYFORM>.Value = "Maybe"
        Subform.Show(task)
        ' DISPLAYFORM goes through Visual Basic's string-to-Boolean conversion, and the
        ' exception's message is reported as the error.
        Assert.StartsWith("Error Conversion from string ""Maybe"" to type 'Boolean'", Subform.Errors.ToString())
    End Sub
End Class
