Option Strict Off
Option Explicit On

Imports FlexFlow.ffInterfaces
Imports ErrorMessage_Form

Public Class frmUDP
    Inherits BaseForm.frmSubformBase

    'Variables to store the task setting from XML file.

    Private m_Index As Integer = 0
    ''' <summary>
    ''' Tells a match on the first pattern apart from a mismatch, because CheckPattern returns 0 for
    ''' both.
    ''' </summary>
    Private m_blnCheckPattern As Boolean = False
    Private m_StoredProcedureName As String
    Private m_DisplayForm As Boolean
    ''' <summary>
    ''' Keyed by 1-based step strings "1", "2", and so on. The pattern and message collections are
    ''' looked up with the same keys, so they need an entry for every step.
    ''' </summary>
    Private m_ScanSequence As FlexFlow.SettingsCollection = Nothing
    Private m_DataFormat As FlexFlow.SettingsCollection = Nothing
    Private m_DataMessage As FlexFlow.SettingsCollection = Nothing
    ''' <summary>
    ''' Zero-based scanned values: slot i holds the answer to the prompt with key i+1.
    ''' </summary>
    Private m_ExtraData() As Object
    Private m_oErrForm As IFFErrorMessageForm = ErrorMessageFormLoader.GetErrorMessageForm()

    '----------------------------------------------------------------------
    ' Method:    GetTaskSetting
    '
    '    Reads the task settings and sizes the input data array.
    '
    ' Parameters: 
    '      none
    '----------------------------------------------------------------------
    Private Sub GetTaskSetting()
        Try
            m_StoredProcedureName = MyBase.Task.GetSetting(TST_SP_NAME)
            ' CBool accepts "True"/"False" or a number. Any other text throws, and ShowSubForm
            ' stops with the error.
            m_DisplayForm = CBool(MyBase.Task.GetSetting(TST_DISPLAY_FORM))
            m_ScanSequence = MyBase.Task.GetSettingCollection(TST_SCAN_SEQUENCE)
            m_DataFormat = MyBase.Task.GetSettingCollection(TST_DATA_PATTERN)
            m_DataMessage = MyBase.Task.GetSettingCollection(TST_SCAN_MESSAGE)
            ' One slot per step. An empty sequence gives an empty array, and UpdateCaption then
            ' raises an error for it.
            ReDim m_ExtraData(m_ScanSequence.Count() - 1)
        Catch ex As FFSystem.FFException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '----------------------------------------------------------------------
    ' Method:    ShowSubForm
    '
    '    Retrieves the task setting then either
    '    1) shows the user input form (DISPLAYFORM setting is True), or
    '    2) executes stored procedure (DISPLAYFORM setting is False).
    '    Closes subform if all data collected.
    '
    ' Parameters: 
    '      none
    '----------------------------------------------------------------------
    Public Overrides Sub ShowSubForm()
        Try
            ' Clears the index and scanned values from a previous run so each showing starts at
            ' the first step.
            Call DisposeObject()
            Call GetTaskSetting()

            If m_DisplayForm Then

                ' Sets the first prompt before the form appears. An empty sequence stops here and
                ' the form is not shown.
                If Not UpdateCaption() Then Exit Sub
                Call MyBase.ShowSubForm()

                ' set focus
                Call ShiftFocus(txtExtraData)
            Else
                ' Without the form nothing is scanned, so the procedure runs at once. The subform
                ' closes only when it returns 0.
                If (ExecSP() = 0) Then
                    Call MyBase.CloseSubForm()
                Else
                    Call ReloadDefaultTaskGroup()
                End If
            End If
        Catch ex As FFSystem.FFException
            Call m_oErrForm.RaiseError(ex)
        Catch ex As Exception
            Call m_oErrForm.RaiseError(ex)
        End Try
    End Sub

    '----------------------------------------------------------------------
    ' Method:    UpdateCaption
    '
    '    Update Scan Sequence label and increment the array index.
    '    If there is no more array item, exit.
    '
    ' Parameters:
    '       None
    ' Returns:
    '	True : More item in array
    '	False : Last item in array - Exit
    '----------------------------------------------------------------------
    Private Function UpdateCaption() As Boolean
        Try
            If m_ScanSequence.Count() = 0 Then
                m_oErrForm.RaiseError(1000082)
                Call MyBase.ReloadDefaultTaskGroup()
                Exit Function
            Else
                ' The index is advanced before the lookup, so the first call moves from 0 to 1 and
                ' reads key "1". With three steps, the keys are "1", "2" and "3".
                m_Index = m_Index + 1
                lblHeader.Text = m_DataMessage.Item(m_Index.ToString).Value
                lblCaption.Text = m_ScanSequence.Item(m_Index.ToString).Value
                txtExtraData.Text = ""
                txtExtraData.Focus()

                ' Set return value to more items mode
                UpdateCaption = True
                Exit Function
            End If
        Catch ex As FFSystem.FFException
            Call m_oErrForm.RaiseError(ex)
            Call MyBase.ReloadDefaultTaskGroup()
        Catch ex As Exception
            Call m_oErrForm.RaiseError(ex, "UpdateCaption")
            Call MyBase.ReloadDefaultTaskGroup()
        End Try
        ' Set return value to last items mode
        UpdateCaption = False
    End Function

    '----------------------------------------------------------------------
    ' Method:    CheckPattern
    '
    '    Check entered data pattern with the setting
    '
    ' Parameters:
    '	Value - Entered data
    ' Returns:
    '	Array index of the item that data pattern matched. - Pattern matched
    '	0 with m_blnCheckPattern False - Pattern mismatched, or an error that reloaded the task group
    '	-1 - Error
    '----------------------------------------------------------------------
    Private Function CheckPattern(ByVal Value As String) As Integer
        Try
            ' Patterns for the current step are separated by ";". For example, "A*;B###" gives two
            ' patterns, tried in order.
            Dim arrPattern() As String = m_DataFormat.Item(m_Index.ToString).Value.Split(";")
            Dim intIndex As Integer

            For intIndex = LBound(arrPattern) To UBound(arrPattern)
                ' Like is case-sensitive under the default Option Compare Binary, so the pattern
                ' is upper-cased here and the caller upper-cases Value. Wildcards follow Like: *
                ' any run, ? one character, # one digit.
                If Value Like arrPattern(intIndex).Trim.ToUpper Then
                    m_blnCheckPattern = True
                    Return intIndex
                Else
                    m_blnCheckPattern = False
                End If
            Next

            ' No pattern matched. The text is cleared for a rescan, and the function returns 0
            ' with the flag False.
            Call m_oErrForm.RaiseError(1000038, Value & " <> " & m_DataFormat.Item(m_Index.ToString).Value)
            txtExtraData.Text = ""
            txtExtraData.Focus()
        Catch ex As FFSystem.FFException
            Call m_oErrForm.RaiseError(ex)
            Call ShiftFocus(txtExtraData)
            Return -1
        Catch ex As Exception
            Call m_oErrForm.RaiseError(ex, "CheckPattern")
            Call MyBase.ReloadDefaultTaskGroup()
            m_blnCheckPattern = False
        End Try
    End Function

    '----------------------------------------------------------------------
    ' Method:    GetTraceabilityBuilder
    '
    '    Creates a Traceability Builder and adds Traceability Info. Objects are 
    '    checked against the Nothing value to see if they exist or not.
    ' Parameters:
    '	None
    ' Returns:
    '	TraceabilityBuilder with traceability info
    '----------------------------------------------------------------------
    Private Function GetTraceabilityBuilder() As FlexFlow.TraceabilityBuilder
        Try
            'Record all traceability info
            Dim oTraceBuilder As New FlexFlow.TraceabilityBuilder()
            ' Only context objects that exist are recorded, so the builder can hold no entries.
            If SMTMachine IsNot Nothing Then
                oTraceBuilder.AddTraceInfo("TMAC", SMTMachine.ID)
            End If
            If MachineTable IsNot Nothing Then
                oTraceBuilder.AddTraceInfo("TTBL", MachineTable.ID)
            End If
            If MachineTableSlot IsNot Nothing Then
                oTraceBuilder.AddTraceInfo("TTSL", MachineTableSlot.ID)
            End If
            If Cart IsNot Nothing Then
                oTraceBuilder.AddTraceInfo("TCRT", Cart.ID)
            End If
            If Line IsNot Nothing Then
                oTraceBuilder.AddTraceInfo("TLNE", Line.ID)
            End If
            If Station IsNot Nothing Then
                oTraceBuilder.AddTraceInfo("TSMR", Station.ID)
            End If
            If FMS IsNot Nothing Then
                oTraceBuilder.AddTraceInfo("TFMS", FMS.ID)
            End If
            Return oTraceBuilder
        Catch ex As FFSystem.FFException
            Call m_oErrForm.RaiseError(ex)
            Return Nothing
        Catch ex As Exception
            Call m_oErrForm.RaiseError(ex, "GetTraceabilityBuilder")
            Call MyBase.ReloadDefaultTaskGroup()
            Return Nothing
        End Try
    End Function

    '----------------------------------------------------------------------
    ' Method:    CollectData
    '
    '    Check the entered data pattern and Execute stored procedure or show setting form
    '	 depending on the DISPLAYFORM task setting.
    '
    ' Parameters:
    '	Value - Entered data
    ' Returns:
    '	None
    '----------------------------------------------------------------------
    Private Sub CollectData(ByVal Value As String)
        Try

            ' -1 means an exception was raised. A mismatch also returns 0, so the flag below
            ' decides whether the scan is accepted.
            If CheckPattern(Value.ToUpper) >= 0 Then ' Check for data pattern
                If Not m_blnCheckPattern Then
                    Exit Sub
                End If
                
                ' Step n goes to slot n-1. For example, the third scan is stored in
                ' m_ExtraData(2).
                m_ExtraData(m_Index - 1) = Value        ' Store input data

                ' More steps remain while the count exceeds the current step. With 3 steps, after
                ' the third scan 3 > 3 is false, so the procedure runs.
                If m_ScanSequence.Count() > m_Index Then
                    If Not UpdateCaption() Then
                        Exit Sub
                    End If

                    txtExtraData.Text = ""

                    Call ShiftFocus(txtExtraData)
                ElseIf (ExecSP() = 0) Then
                    Call MyBase.CloseSubForm()
                Else
                    ' The procedure failed, so the sequence restarts from the first prompt.
                    ' Earlier answers are overwritten as they are scanned again.
                    m_Index = 0
                    Call UpdateCaption()
                End If

            Else
                Call MyBase.ReloadDefaultTaskGroup()
            End If

        Catch ex As FFSystem.FFException
            Call m_oErrForm.RaiseError(ex)
            Call MyBase.ReloadDefaultTaskGroup()
        Catch ex As Exception
            Call m_oErrForm.RaiseError(ex, "CollectData")
            Call MyBase.ReloadDefaultTaskGroup()
        End Try
    End Sub

    '----------------------------------------------------------------------
    ' Method:    ExecSP
    '
    '    Call stored procedure to update the production order.
    '
    ' Parameters:
    '	none
    ' Returns:
    '	The procedure's return value (0 - executed), -1 - error
    '----------------------------------------------------------------------
    Public Function ExecSP() As Integer
        Dim dsPm As DataSet
        Dim intRV As Integer
        Dim oXMLDetailBuilder As FlexFlow.XMLDetailBuilder
        Dim setting As FlexFlow.SettingsCollection.Setting
        Dim oHashtable As New Hashtable
        Dim intRowCount As Integer
        Dim oPackageCollection As FlexFlow.PackageCollection

        'Building StoredProcBuilder object
        Dim oStoredProcBuilder As New FlexFlow.StoredProcBuilder()
        Dim oDb As New FFSystem.DatabaseWrapper()

        Try
            ' Extra data is built only when values were scanned through the form. Otherwise the
            ' builder stays Nothing.
            If m_DisplayForm Then
                oXMLDetailBuilder = New FlexFlow.XMLDetailBuilder()

                If oXMLDetailBuilder IsNot Nothing Then
                    ' Pairs each step's sequence value with the scanned value at the same
                    ' position. This assumes the collection enumerates in the same order as the
                    ' step keys.
                    For Each setting In m_ScanSequence
                        oHashtable.Add(intRowCount, setting.Value)
                        intRowCount = intRowCount + 1
                    Next

                    ' Row keys run from 0 to count-1, matching the zero-based m_ExtraData slots.
                    For intRowCount = 0 To oHashtable.Count - 1
                        oXMLDetailBuilder.Add(CType(oHashtable.Item(intRowCount), String), CType(m_ExtraData(intRowCount), String))
                    Next
                End If

            End If

            'Record all other data
            If ProductionOrder IsNot Nothing Then
                ' When a production order is present, its part replaces any part already set.
                Part = ProductionOrder.Part
            End If

            ' With no packages on the form, the package collection stored as custom data under
            ' PRM_PACKAGES is used.
            If Packages.Count() = 0 Then
                oPackageCollection = CType(FlexFlow.UtilityMgr.GetCustomData(PRM_PACKAGES), FlexFlow.PackageCollection)
            Else
                oPackageCollection = Packages
            End If

            oStoredProcBuilder.StoredProcName = m_StoredProcedureName

            ' Absent context objects are left out of the call instead of being passed as Nothing.
            If Unit IsNot Nothing Then
                oStoredProcBuilder.AddParameter("@xmlUnitSN", Unit)
            End If
            If MaterialUnit IsNot Nothing Then
                oStoredProcBuilder.AddParameter("@xmlMaterialUnit", MaterialUnit)
            End If
            If ProductionOrder IsNot Nothing Then
                oStoredProcBuilder.AddParameter("@xmlProdOrder", ProductionOrder)
            End If
            If Part IsNot Nothing Then
                oStoredProcBuilder.AddParameter("@xmlPart", Part)
            End If
            If oPackageCollection IsNot Nothing Then
                oStoredProcBuilder.AddParameter("@xmlPackages", oPackageCollection)
            End If

            Dim oTraceBuilder As FlexFlow.TraceabilityBuilder = Me.GetTraceabilityBuilder
            If oTraceBuilder.GetTraceInfoCount > 0 Then
                If oTraceBuilder IsNot Nothing Then
                    oStoredProcBuilder.AddParameter("@xmlTraceabilityData", oTraceBuilder)
                End If
            End If

            ' Station and employee are always passed, whether or not the other context exists.
            oStoredProcBuilder.AddParameter("@xmlStation", FlexFlow.StationMgr.CurrentStation)
            oStoredProcBuilder.AddParameter("@EmployeeID", FlexFlow.EmployeeMgr.CurrentEmployee())

            oStoredProcBuilder.AddParameter("@xmlExtraData", oXMLDetailBuilder)

            'call stored procedure
            oStoredProcBuilder.Execute()

            'get return values
            dsPm = oStoredProcBuilder.ReturnDataSet
            intRV = CInt(oStoredProcBuilder.ReturnValue)

        Catch ex As FFSystem.FFException
            Call m_oErrForm.RaiseError(ex)
            Return -1
        Catch ex As Exception
            Call m_oErrForm.RaiseError(ex)
            Return -1
        End Try
        Return intRV
    End Function

    '----------------------------------------------------------------------
    ' Event:  cmdReset_Click  (Handles cmdReset.Click)
    '
    '    Reloads the default task group when user presses the Reset
    '    button on the screen.
    '
    ' Parameters:
    '	sender - the object (such as a button) that triggered the Click event.
    '   e - a set of event data
    '----------------------------------------------------------------------
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Call MyBase.ReloadDefaultTaskGroup()
    End Sub

    '----------------------------------------------------------------------
    ' Event:  txtExtraData_KeyPress  (Handles txtExtraData.KeyPress)
    '
    '    Process input text when Enter key is pressed
    '
    ' Parameters:
    '	sender - the object (such as a button) that triggered the Click event.
    '   e - a set of event data
    '----------------------------------------------------------------------
    Private Sub txtExtraData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtExtraData.KeyPress
        ' The Enter key sends a carriage return.
        If e.KeyChar = ControlChars.Cr Then
            ' Blank input is ignored. The trimmed text is logged to the parent window before
            ' validation, so rejected scans are logged too.
            If txtExtraData.Text.Trim.Length <> 0 Then
                Call MyBase.LogMessageToParentWindow(txtExtraData.Text.Trim)
                Call CollectData(txtExtraData.Text.Trim)
            End If
        End If
    End Sub

    '----------------------------------------------------------------------
    ' Method:    DisposeObject
    '
    '    Initialise all local variables
    '
    ' Parameters:
    '	none
    '----------------------------------------------------------------------
    Private Sub DisposeObject()
        ' Index 0 means no prompt has been shown yet. UpdateCaption moves to step 1.
        m_Index = 0
        m_blnCheckPattern = False
        m_StoredProcedureName = ""
        m_DisplayForm = False
        m_ScanSequence = Nothing
        m_DataFormat = Nothing
        m_DataMessage = Nothing
        m_ExtraData = Nothing
    End Sub

End Class
