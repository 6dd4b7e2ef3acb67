<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmUDP
    Inherits BaseForm.frmSubformBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents txtExtraData As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCaption = New System.Windows.Forms.Label
        Me.txtExtraData = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'pnlButton
        '
        Me.pnlButton.Location = New System.Drawing.Point(0, 372)
        Me.pnlButton.Name = "pnlButton"
        Me.pnlButton.Size = New System.Drawing.Size(525, 37)
        '
        'lblHeader
        '
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(525, 37)
        '
        'cmdReset
        '
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(104, 37)
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(24, 64)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(139, 27)
        Me.lblCaption.TabIndex = 89
        Me.lblCaption.Text = "Setting Value"
        '
        'txtExtraData
        '
        Me.txtExtraData.BackColor = System.Drawing.SystemColors.Window
        Me.txtExtraData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExtraData.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExtraData.ForeColor = System.Drawing.Color.Black
        Me.txtExtraData.Location = New System.Drawing.Point(24, 96)
        Me.txtExtraData.Name = "txtExtraData"
        Me.txtExtraData.Size = New System.Drawing.Size(544, 31)
        Me.txtExtraData.TabIndex = 101
        Me.txtExtraData.Text = ""
        '
        'frmUDP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(9, 20)
        Me.ClientSize = New System.Drawing.Size(525, 409)
        Me.Controls.Add(Me.txtExtraData)
        Me.Controls.Add(Me.lblCaption)
        Me.Name = "frmUDP"
        Me.Controls.SetChildIndex(Me.lblCaption, 0)
        Me.Controls.SetChildIndex(Me.txtExtraData, 0)
        Me.Controls.SetChildIndex(Me.pnlButton, 0)
        Me.Controls.SetChildIndex(Me.lblHeader, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
