<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TimerReceive = New System.Windows.Forms.Timer(Me.components)
        Me.TextBoxCh0 = New System.Windows.Forms.TextBox
        Me.TextBoxCh1 = New System.Windows.Forms.TextBox
        Me.LabelCh0 = New System.Windows.Forms.Label
        Me.LabelCh1 = New System.Windows.Forms.Label
        Me.ButtonSubscribe = New System.Windows.Forms.Button
        Me.ButtonUnsubscribe = New System.Windows.Forms.Button
        Me.LabelDevice = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'TimerReceive
        '
        Me.TimerReceive.Enabled = True
        Me.TimerReceive.Interval = 1
        '
        'TextBoxCh0
        '
        Me.TextBoxCh0.Location = New System.Drawing.Point(12, 34)
        Me.TextBoxCh0.Name = "TextBoxCh0"
        Me.TextBoxCh0.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxCh0.TabIndex = 0
        '
        'TextBoxCh1
        '
        Me.TextBoxCh1.Location = New System.Drawing.Point(137, 34)
        Me.TextBoxCh1.Name = "TextBoxCh1"
        Me.TextBoxCh1.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxCh1.TabIndex = 0
        '
        'LabelCh0
        '
        Me.LabelCh0.AutoSize = True
        Me.LabelCh0.Location = New System.Drawing.Point(12, 9)
        Me.LabelCh0.Name = "LabelCh0"
        Me.LabelCh0.Size = New System.Drawing.Size(61, 13)
        Me.LabelCh0.TabIndex = 1
        Me.LabelCh0.Text = "Aux Input 1"
        '
        'LabelCh1
        '
        Me.LabelCh1.AutoSize = True
        Me.LabelCh1.Location = New System.Drawing.Point(134, 9)
        Me.LabelCh1.Name = "LabelCh1"
        Me.LabelCh1.Size = New System.Drawing.Size(61, 13)
        Me.LabelCh1.TabIndex = 1
        Me.LabelCh1.Text = "Aux Input 2"
        '
        'ButtonSubscribe
        '
        Me.ButtonSubscribe.Location = New System.Drawing.Point(162, 69)
        Me.ButtonSubscribe.Name = "ButtonSubscribe"
        Me.ButtonSubscribe.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSubscribe.TabIndex = 3
        Me.ButtonSubscribe.Text = "Subscribe"
        Me.ButtonSubscribe.UseVisualStyleBackColor = True
        '
        'ButtonUnsubscribe
        '
        Me.ButtonUnsubscribe.Location = New System.Drawing.Point(72, 69)
        Me.ButtonUnsubscribe.Name = "ButtonUnsubscribe"
        Me.ButtonUnsubscribe.Size = New System.Drawing.Size(75, 23)
        Me.ButtonUnsubscribe.TabIndex = 4
        Me.ButtonUnsubscribe.Text = "Unsubscribe"
        Me.ButtonUnsubscribe.UseVisualStyleBackColor = True
        '
        'LabelDevice
        '
        Me.LabelDevice.AutoSize = True
        Me.LabelDevice.Location = New System.Drawing.Point(12, 74)
        Me.LabelDevice.Name = "LabelDevice"
        Me.LabelDevice.Size = New System.Drawing.Size(0, 13)
        Me.LabelDevice.TabIndex = 5
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(252, 109)
        Me.Controls.Add(Me.LabelDevice)
        Me.Controls.Add(Me.ButtonUnsubscribe)
        Me.Controls.Add(Me.ButtonSubscribe)
        Me.Controls.Add(Me.LabelCh1)
        Me.Controls.Add(Me.LabelCh0)
        Me.Controls.Add(Me.TextBoxCh1)
        Me.Controls.Add(Me.TextBoxCh0)
        Me.Name = "FormMain"
        Me.Text = "AuxReader"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TimerReceive As System.Windows.Forms.Timer
    Friend WithEvents TextBoxCh0 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCh1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCh0 As System.Windows.Forms.Label
    Friend WithEvents LabelCh1 As System.Windows.Forms.Label
    Friend WithEvents ButtonSubscribe As System.Windows.Forms.Button
    Friend WithEvents ButtonUnsubscribe As System.Windows.Forms.Button
    Friend WithEvents LabelDevice As System.Windows.Forms.Label

End Class
