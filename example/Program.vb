' A short host example: does the part of the shop-floor client that loads this subform, and no more.
' Usage: Example TASKFILE [Name=Value ...]
Public Module Program
    Sub Main(args As String())
        Dim form = CreateSubform(args)
        form.ShowSubForm()
        If form.Visible Then Application.Run(form)
    End Sub

    ''' <summary>
    ''' Creates frmUDP with the task of the file named first and the context named by the arguments
    ''' that follow: Unit, MaterialUnit, ProductionOrder=ID,PARTID, Part, Packages=ID,ID..., UDPPACKAGE=ID,ID...
    ''' (the packages stored as custom data), SMTMachine, MachineTable, MachineTableSlot, Cart, Line,
    ''' Station, FMS, CurrentStation and Employee (the signed-in employee).
    ''' </summary>
    Public Function CreateSubform(args As String()) As UDP.frmUDP
        Dim form As New UDP.frmUDP With {.Task = New FlexFlow.Task(args(0))}
        For Each argument In args.Skip(1)
            Dim name = argument.Split("="c)(0)
            Dim ids = argument.Substring(name.Length + 1).Split(","c)
            Select Case name
                Case "ProductionOrder"
                    form.ProductionOrder = New FlexFlow.ProductionOrder(ids(0), New FlexFlow.ContextObject("Part", ids(1)))
                Case "Packages"
                    form.Packages.AddRange(ids)
                Case "UDPPACKAGE"
                    Dim packages As New FlexFlow.PackageCollection
                    packages.AddRange(ids)
                    FlexFlow.UtilityMgr.SetCustomData(name, packages)
                Case "CurrentStation"
                    FlexFlow.StationMgr.CurrentStation = New FlexFlow.ContextObject("Station", ids(0))
                Case "Employee"
                    FlexFlow.EmployeeMgr.CurrentEmployee = ids(0)
                Case Else
                    CallByName(form, name, CallType.Set, New FlexFlow.ContextObject(name, ids(0)))
            End Select
        Next
        Return form
    End Function
End Module
