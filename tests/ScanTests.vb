Imports Xunit

Public Class ScanTests
    Private ReadOnly m_ThreeSteps As XElement =
        <Task>
            <DISPLAYFORM>True</DISPLAYFORM>
            <SPNAME>udp_record</SPNAME>
            <SCANSEQUENCE><Setting Key="1">Board</Setting><Setting Key="2">Panel</Setting><Setting Key="3">Lot</Setting></SCANSEQUENCE>
            <DATAPATTERN><Setting Key="1">B###</Setting><Setting Key="2">P-?</Setting><Setting Key="3">L*</Setting></DATAPATTERN>
            <SCANMESSAGE><Setting Key="1">Scan the board</Setting><Setting Key="2">Scan the panel</Setting><Setting Key="3">Scan the lot</Setting></SCANMESSAGE>
        </Task>

    <Fact>
    Public Sub EachStepIsPromptedAndTheScansAreRecordedWithTheirSteps()
        Dim form = Subform.Show(m_ThreeSteps)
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
