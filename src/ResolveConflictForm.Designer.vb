Partial Class ResolveConflictForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents UserLabel As System.Windows.Forms.Label
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Friend WithEvents UserTitleText As System.Windows.Forms.TextBox
    Friend WithEvents ServerTitleText As System.Windows.Forms.TextBox
    Friend WithEvents UserDescriptionText As System.Windows.Forms.TextBox
    Friend WithEvents ServerDescriptionText As System.Windows.Forms.TextBox
    Friend WithEvents KeepUserButton As System.Windows.Forms.Button
    Friend WithEvents KeepServerButton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.UserLabel = New System.Windows.Forms.Label
        Me.ServerLabel = New System.Windows.Forms.Label
        Me.UserTitleText = New System.Windows.Forms.TextBox
        Me.ServerTitleText = New System.Windows.Forms.TextBox
        Me.UserDescriptionText = New System.Windows.Forms.TextBox
        Me.ServerDescriptionText = New System.Windows.Forms.TextBox
        Me.KeepUserButton = New System.Windows.Forms.Button
        Me.KeepServerButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'UserLabel
        '
        Me.UserLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserLabel.Location = New System.Drawing.Point(16, 16)
        Me.UserLabel.Name = "UserLabel"
        Me.UserLabel.Size = New System.Drawing.Size(288, 20)
        Me.UserLabel.Text = "Your version"
        '
        'ServerLabel
        '
        Me.ServerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServerLabel.Location = New System.Drawing.Point(320, 16)
        Me.ServerLabel.Name = "ServerLabel"
        Me.ServerLabel.Size = New System.Drawing.Size(288, 20)
        Me.ServerLabel.Text = "Database version"
        '
        'UserTitleText
        '
        Me.UserTitleText.Location = New System.Drawing.Point(16, 40)
        Me.UserTitleText.Name = "UserTitleText"
        Me.UserTitleText.ReadOnly = True
        Me.UserTitleText.Size = New System.Drawing.Size(288, 20)
        Me.UserTitleText.TabIndex = 0
        '
        'ServerTitleText
        '
        Me.ServerTitleText.Location = New System.Drawing.Point(320, 40)
        Me.ServerTitleText.Name = "ServerTitleText"
        Me.ServerTitleText.ReadOnly = True
        Me.ServerTitleText.Size = New System.Drawing.Size(288, 20)
        Me.ServerTitleText.TabIndex = 1
        '
        'UserDescriptionText
        '
        Me.UserDescriptionText.Location = New System.Drawing.Point(16, 72)
        Me.UserDescriptionText.Multiline = True
        Me.UserDescriptionText.Name = "UserDescriptionText"
        Me.UserDescriptionText.ReadOnly = True
        Me.UserDescriptionText.Size = New System.Drawing.Size(288, 120)
        Me.UserDescriptionText.TabIndex = 2
        '
        'ServerDescriptionText
        '
        Me.ServerDescriptionText.Location = New System.Drawing.Point(320, 72)
        Me.ServerDescriptionText.Multiline = True
        Me.ServerDescriptionText.Name = "ServerDescriptionText"
        Me.ServerDescriptionText.ReadOnly = True
        Me.ServerDescriptionText.Size = New System.Drawing.Size(288, 120)
        Me.ServerDescriptionText.TabIndex = 3
        '
        'KeepUserButton
        '
        Me.KeepUserButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KeepUserButton.Location = New System.Drawing.Point(16, 208)
        Me.KeepUserButton.Name = "KeepUserButton"
        Me.KeepUserButton.Size = New System.Drawing.Size(288, 32)
        Me.KeepUserButton.TabIndex = 4
        Me.KeepUserButton.Text = "Keep My Version"
        '
        'KeepServerButton
        '
        Me.KeepServerButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KeepServerButton.Location = New System.Drawing.Point(320, 208)
        Me.KeepServerButton.Name = "KeepServerButton"
        Me.KeepServerButton.Size = New System.Drawing.Size(288, 32)
        Me.KeepServerButton.TabIndex = 5
        Me.KeepServerButton.Text = "Keep Database Version"
        '
        'ResolveConflictForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(624, 256)
        Me.Controls.Add(Me.KeepServerButton)
        Me.Controls.Add(Me.KeepUserButton)
        Me.Controls.Add(Me.ServerDescriptionText)
        Me.Controls.Add(Me.UserDescriptionText)
        Me.Controls.Add(Me.ServerTitleText)
        Me.Controls.Add(Me.UserTitleText)
        Me.Controls.Add(Me.ServerLabel)
        Me.Controls.Add(Me.UserLabel)
        Me.Name = "ResolveConflictForm"
        Me.Text = "Resolve Conflict"
        Me.ResumeLayout(False)

    End Sub
End Class
