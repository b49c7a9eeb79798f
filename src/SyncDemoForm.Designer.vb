Partial Class SyncDemoForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents CreateThreads As System.Windows.Forms.Button
    Private m_CounterLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.CreateThreads = New System.Windows.Forms.Button
        Me.m_CounterLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()

        Me.CreateThreads.Location = New System.Drawing.Point(32, 32)
        Me.CreateThreads.Name = "CreateThreads"
        Me.CreateThreads.Size = New System.Drawing.Size(112, 23)
        Me.CreateThreads.TabIndex = 0
        Me.CreateThreads.Text = "Create Threads"

        Me.m_CounterLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_CounterLabel.ForeColor = System.Drawing.Color.Red
        Me.m_CounterLabel.Location = New System.Drawing.Point(32, 80)
        Me.m_CounterLabel.Name = "m_CounterLabel"
        Me.m_CounterLabel.Size = New System.Drawing.Size(128, 64)
        Me.m_CounterLabel.TabIndex = 1
        Me.m_CounterLabel.Text = "0"

        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(248, 165)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.m_CounterLabel, Me.CreateThreads})
        Me.Name = "SyncDemoForm"
        Me.Text = "Sync Demo"
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent

End Class
