' Stand-in for the host framework's subform base, BaseForm.frmSubformBase: a form with a header, a
' button panel holding Reset, the task and the context that the host hands a subform. The parent
' window is the console: each message to it, and each close, is one line on standard output.
Namespace BaseForm
    Public Class frmSubformBase
        Inherits Form

        Protected WithEvents lblHeader As New Label With {.Dock = DockStyle.Top}
        Protected WithEvents pnlButton As New Panel With {.Dock = DockStyle.Bottom}
        Protected WithEvents cmdReset As New Button With {.Text = "Reset"}

        Public Property Task As FlexFlow.Task
        Public Property Unit As FlexFlow.ContextObject
        Public Property MaterialUnit As FlexFlow.ContextObject
        Public Property ProductionOrder As FlexFlow.ProductionOrder
        Public Property Part As FlexFlow.ContextObject
        Public Property Packages As New FlexFlow.PackageCollection
        Public Property SMTMachine As FlexFlow.ContextObject
        Public Property MachineTable As FlexFlow.ContextObject
        Public Property MachineTableSlot As FlexFlow.ContextObject
        Public Property Cart As FlexFlow.ContextObject
        Public Property Line As FlexFlow.ContextObject
        Public Property Station As FlexFlow.ContextObject
        Public Property FMS As FlexFlow.ContextObject

        Public Sub New()
            pnlButton.Controls.Add(cmdReset)
            Controls.Add(lblHeader)
            Controls.Add(pnlButton)
        End Sub

        Public Overridable Sub ShowSubForm()
            Show()
        End Sub

        ''' <summary>The task is done.</summary>
        Public Sub CloseSubForm()
            Console.WriteLine("CloseSubForm")
            Close()
        End Sub

        ''' <summary>The host goes back to its default task group.</summary>
        Public Sub ReloadDefaultTaskGroup()
            Console.WriteLine("ReloadDefaultTaskGroup")
            Close()
        End Sub

        Public Sub LogMessageToParentWindow(text As String)
            Console.WriteLine("Log: " & text)
        End Sub
    End Class
End Namespace
