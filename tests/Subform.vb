Imports System.IO
Imports System.Reflection
Imports Npgsql

''' <summary>Joins frmUDP as the host example does, drives it as the operator does and reads what it did.</summary>
Module Subform
    Public ReadOnly Output As New StringWriter
    Public ReadOnly Errors As New StringWriter

    ''' <summary>The example task, for a test to change.</summary>
    Public Function ExampleTask() As XElement
        Return XElement.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "task.xml"))
    End Function

    ''' <summary>
    ''' Clears the recorded rows and the console, then shows the subform for the task, with the
    ''' context given as the host example's Name=Value arguments.
    ''' </summary>
    Public Function Show(task As XElement, ParamArray context() As String) As frmUDP
        Dim fileName = Path.GetTempFileName()
        task.Save(fileName)
        Query("TRUNCATE udp_call")
        Output.GetStringBuilder().Clear()
        Errors.GetStringBuilder().Clear()
        Console.SetOut(Output)
        Console.SetError(Errors)
        FlexFlow.UtilityMgr.SetCustomData("UDPPACKAGE", Nothing)
        FlexFlow.StationMgr.CurrentStation = Nothing
        FlexFlow.EmployeeMgr.CurrentEmployee = Nothing
        Dim form = Example.Program.CreateSubform({fileName}.Concat(context).ToArray())
        form.ShowSubForm()
        Return form
    End Function

    ''' <summary>Types the value into the scan field and presses Enter.</summary>
    Public Sub Scan(form As frmUDP, value As String)
        Dim field = form.Controls("txtExtraData")
        field.Text = value
        Dim onKeyPress = GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic)
        onKeyPress.Invoke(field, {New KeyPressEventArgs(ControlChars.Cr)})
    End Sub

    Public Function Header(form As frmUDP) As String
        Return form.Controls("lblHeader").Text
    End Function

    Public Function Query(sql As String) As DataTable
        Dim table As New DataTable
        Using adapter As New NpgsqlDataAdapter(sql, FlexFlow.StoredProcBuilder.ConnectionString)
            adapter.Fill(table)
        End Using
        Return table
    End Function
End Module
