Imports Xunit

Public Class ScanTests
    <Fact>
    Public Sub EachStepIsPromptedAndTheScansAreRecordedWithTheirSteps()
        Dim form = Subform.Show(Subform.ExampleTask())
        Assert.Equal("Scan the board", form.Controls("lblHeader").Text)
        Assert.Equal("Board", form.Controls("lblCaption").Text)
        Assert.Same(form.Controls("txtExtraData"), form.ActiveControl)
        Subform.Scan(form, "B123")
        Assert.Equal("Scan the panel", form.Controls("lblHeader").Text)
        Assert.Equal("", form.Controls("txtExtraData").Text)
        Subform.Scan(form, "p-7")
        Subform.Scan(form, "L42")

        Dim records = Subform.Query("SELECT extra_data FROM udp_call")
        Assert.Equal(1, records.Rows.Count)
        Assert.Equal("<ExtraData><Detail Name=""Board"" Value=""B123"" /><Detail Name=""Panel"" Value=""p-7"" /><Detail Name=""Lot"" Value=""L42"" /></ExtraData>",
                     records.Rows(0)("extra_data"))
        Assert.Equal("", Subform.Errors.ToString())
        Assert.EndsWith("CloseSubForm" & Environment.NewLine, Subform.Output.ToString())
    End Sub
End Class
