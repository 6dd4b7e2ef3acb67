Imports Xunit

Public Class ScanTests
    <Fact>
    Public Sub EachStepIsPromptedAndTheScansAreRecordedWithTheirSteps()
        ' The example task has three steps, Board, Panel and Lot; the first one's prompt and
        ' caption show, and focus starts in the scan field.
        Dim form = Subform.Show(Subform.ExampleTask())
        Assert.Equal("Scan the board", Subform.Header(form))
        Assert.Equal("Board", form.Controls("lblCaption").Text)
        Assert.Same(form.Controls("txtExtraData"), form.ActiveControl)
        Subform.Scan(form, "B123")
        Assert.Equal("Scan the panel", Subform.Header(form))
        Assert.Equal("", form.Controls("txtExtraData").Text)
        ' The lower-case value is accepted and then stored exactly as typed.
        Subform.Scan(form, "p-7")
        Subform.Scan(form, "L42")

        Dim records = Subform.Query("SELECT extra_data FROM udp_call")
        Assert.Equal(1, records.Rows.Count)
        ' One call is made, after the third scan, with one Detail per step in scan order, each
        ' named by the step's caption.
        Assert.Equal("<ExtraData><Detail Name=""Board"" Value=""B123"" /><Detail Name=""Panel"" Value=""p-7"" /><Detail Name=""Lot"" Value=""L42"" /></ExtraData>",
                     records.Rows(0)("extra_data"))
        Assert.Equal("", Subform.Errors.ToString())
        Assert.EndsWith("CloseSubForm" & Environment.NewLine, Subform.Output.ToString())
    End Sub

    <Fact>
    Public Sub AScanIsRejectedUnlessItMatchesOneOfTheStepsPatternsInAnyCase()
        Dim form = Subform.Show(Subform.ExampleTask())
        Subform.Scan(form, "x12")
        ' The rejected value is shown in upper case, followed by every pattern of the step joined
        ' by semicolons.
        Assert.Equal("Error 1000038: X12 <> B###;SN*" & Environment.NewLine, Subform.Errors.ToString())
        Assert.Equal("", form.Controls("txtExtraData").Text)
        Assert.Equal("Scan the board", Subform.Header(form))

        ' The step's second pattern matches regardless of case.
        Subform.Scan(form, "sn55")
        Assert.Equal("Scan the panel", Subform.Header(form))

        Dim task = Subform.ExampleTask()
        ' A malformed pattern for the Lot step, the third Setting: the test expects the last scan
        ' to end the task with ReloadDefaultTaskGroup instead of a rejection.
        task.<DATAPATTERN>.<Setting>(2).Value = "L["
        form = Subform.Show(task)
        For Each value In {"B123", "P-7", "L42"}
            Subform.Scan(form, value)
        Next
        Assert.EndsWith("ReloadDefaultTaskGroup" & Environment.NewLine, Subform.Output.ToString())
    End Sub

    <Fact>
    Public Sub ABlankScanIsIgnoredAndOthersAreLoggedTrimmedBeforeTheCheck()
        Dim form = Subform.Show(Subform.ExampleTask())
        ' A blank scan writes nothing to either stream and leaves the step where it was.
        Subform.Scan(form, "   ")
        Assert.Equal("", Subform.Output.ToString() & Subform.Errors.ToString())
        Assert.Equal("Scan the board", Subform.Header(form))

        Subform.Scan(form, " x12 ")
        Subform.Scan(form, " B123 ")
        ' Each nonblank scan is logged trimmed before the check, so the rejected value is logged
        ' as typed, in lower case.
        Assert.Equal("Log: x12" & Environment.NewLine & "Log: B123" & Environment.NewLine, Subform.Output.ToString())
    End Sub

    <Fact>
    Public Sub ResetReloadsTheDefaultTaskGroup()
        Dim form = Subform.Show(Subform.ExampleTask())
        ' The search includes child controls because cmdReset sits inside pnlButton rather than
        ' directly on the form.
        CType(form.Controls.Find("cmdReset", True)(0), Button).PerformClick()
        Assert.Equal("ReloadDefaultTaskGroup" & Environment.NewLine, Subform.Output.ToString())
    End Sub
End Class
