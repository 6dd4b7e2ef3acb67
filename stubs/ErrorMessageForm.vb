' Stand-ins for the host framework's error message form: FlexFlow.ffInterfaces.IFFErrorMessageForm and
' ErrorMessage_Form.ErrorMessageFormLoader. Each error is one line on standard error; nothing waits.
Namespace FlexFlow.ffInterfaces
    Public Interface IFFErrorMessageForm
        Sub RaiseError(ex As Exception)
        Sub RaiseError(ex As Exception, where As String)
        Sub RaiseError(messageNumber As Integer)
        Sub RaiseError(messageNumber As Integer, detail As String)
    End Interface
End Namespace

Namespace ErrorMessage_Form
    Public Class ErrorMessageFormLoader
        Public Shared Function GetErrorMessageForm() As FlexFlow.ffInterfaces.IFFErrorMessageForm
            Return New ErrorMessageForm()
        End Function
    End Class

    Public Class ErrorMessageForm
        Implements FlexFlow.ffInterfaces.IFFErrorMessageForm

        Public Sub RaiseError(ex As Exception) Implements FlexFlow.ffInterfaces.IFFErrorMessageForm.RaiseError
            Report(ex.Message, "")
        End Sub

        Public Sub RaiseError(ex As Exception, where As String) Implements FlexFlow.ffInterfaces.IFFErrorMessageForm.RaiseError
            Report(ex.Message, where)
        End Sub

        Public Sub RaiseError(messageNumber As Integer) Implements FlexFlow.ffInterfaces.IFFErrorMessageForm.RaiseError
            Report(CStr(messageNumber), "")
        End Sub

        Public Sub RaiseError(messageNumber As Integer, detail As String) Implements FlexFlow.ffInterfaces.IFFErrorMessageForm.RaiseError
            Report(CStr(messageNumber), detail)
        End Sub

        Private Shared Sub Report(what As String, detail As String)
            Console.Error.WriteLine("Error " & what & If(detail = "", "", ": " & detail))
        End Sub
    End Class
End Namespace
