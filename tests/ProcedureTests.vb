Imports Xunit

Public Class ProcedureTests
    <Fact>
    Public Sub AFailingOrRefusingProcedureRestartsTheSequence()
        ' Execute passes each argument by name, so this function's parameter names are what the
        ' call is matched against; it gives back 1 without recording anything in udp_call.
        Subform.Query("CREATE OR REPLACE FUNCTION udp_refuse(xmlStation text, EmployeeID text, xmlExtraData text) RETURNS integer LANGUAGE sql AS 'SELECT 1'")
        ' Nothing in this file creates udp_none, so the first pass expects the call to fail and be
        ' reported, while the second gets the result 1 from udp_refuse; both must leave the form
        ' open.
        For Each procedure In {"udp_none", "udp_refuse"}
            Dim task = Subform.ExampleTask()
            task.<SPNAME>.Value = procedure
            Dim form = Subform.Show(task)
            For Each value In {"B123", "P-7", "L42"}
                Subform.Scan(form, value)
            Next
            ' An error naming the procedure is expected only in the udp_none pass; a result of 1
            ' is not reported as an error.
            Assert.Equal(procedure = "udp_none", Subform.Errors.ToString().Contains("udp_none"))
            Assert.Equal("Scan the board", Subform.Header(form))
            Assert.Equal("", form.Controls("txtExtraData").Text)
            ' Both outcomes restart at the first step with an empty field, and neither reports the
            ' task as done.
            Assert.DoesNotContain("CloseSubForm", Subform.Output.ToString())
        Next
    End Sub

    <Fact>
    Public Sub WithoutTheFormTheProcedureRunsAtOnce()
        Dim task = Subform.ExampleTask()
        ' With the form switched off, the test expects the procedure to run inside ShowSubForm, so
        ' no scans precede it and the form stays hidden.
        task.<DISPLAYFORM>.Value = "False"
        Dim form = Subform.Show(task)
        Assert.False(form.Visible)
        Assert.Equal("CloseSubForm" & Environment.NewLine, Subform.Output.ToString())
        Dim records = Subform.Query("SELECT extra_data FROM udp_call")
        Assert.Equal(1, records.Rows.Count)
        ' No step was scanned, so the extra data reaches the table as NULL rather than as an empty
        ' ExtraData element.
        Assert.Equal(DBNull.Value, records.Rows(0)(0))

        ' The same hidden-form task with a failing procedure ends in ReloadDefaultTaskGroup
        ' instead of CloseSubForm, unlike the shown form, which restarts its sequence.
        task.<SPNAME>.Value = "udp_none"
        Subform.Show(task)
        Assert.Contains("udp_none", Subform.Errors.ToString())
        Assert.Equal("ReloadDefaultTaskGroup" & Environment.NewLine, Subform.Output.ToString())
    End Sub

    <Fact>
    Public Sub TheContextThatIsPresentIsPassedToTheProcedure()
        Dim task = Subform.ExampleTask()
        task.<DISPLAYFORM>.Value = "False"
        ' Part=PT1 and ProductionOrder=PO1,PT9 both set a part, yet the expected part column is
        ' PT9, the order's own part; likewise Packages=P1 wins over the stored UDPPACKAGE=U1.
        Subform.Show(task, "Unit=SN1", "MaterialUnit=M1", "ProductionOrder=PO1,PT9", "Part=PT1", "Packages=P1", "UDPPACKAGE=U1",
                     "SMTMachine=MC1", "Line=L1", "CurrentStation=S1", "Employee=E1")
        Const Columns = "SELECT unit_sn, material_unit, prod_order, part, packages, traceability_data, station, employee_id FROM udp_call"
        ' SMTMachine and Line each become one Trace element, coded TMAC and TLNE in that order,
        ' and the employee is passed as its bare ID.
        Assert.Equal({"<Unit ID=""SN1"" />", "<MaterialUnit ID=""M1"" />", "<ProductionOrder ID=""PO1"" />", "<Part ID=""PT9"" />",
                      "<Packages><Package ID=""P1"" /></Packages>", "<Traceability><Trace Code=""TMAC"" ID=""MC1"" /><Trace Code=""TLNE"" ID=""L1"" /></Traceability>",
                      "<Station ID=""S1"" />", "E1"}, Subform.Query(Columns).Rows(0).ItemArray)

        ' Show has cleared station, employee and custom data first, so the only context left is
        ' U1; an empty package list and a Traceability with no Trace elements both reach the table
        ' as NULL.
        Subform.Show(task, "UDPPACKAGE=U1")
        Assert.Equal({DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, "<Packages><Package ID=""U1"" /></Packages>", DBNull.Value, DBNull.Value, DBNull.Value},
                     Subform.Query(Columns).Rows(0).ItemArray)
    End Sub
End Class
