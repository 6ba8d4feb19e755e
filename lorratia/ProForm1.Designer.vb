<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProForm1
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
        Me.Cir1 = New lorratia.CircularProgressBar()
        Me.SuspendLayout()
        '
        'Cir1
        '
        Me.Cir1.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Cir1.BackgroundColor = System.Drawing.Color.Coral
        Me.Cir1.CenterText = ""
        Me.Cir1.LineWidth = 10
        Me.Cir1.Location = New System.Drawing.Point(9, 3)
        Me.Cir1.Maximum = 100
        Me.Cir1.Name = "Cir1"
        Me.Cir1.Progress = 0R
        Me.Cir1.ProgressColor = System.Drawing.Color.Blue
        Me.Cir1.Size = New System.Drawing.Size(100, 100)
        Me.Cir1.TabIndex = 0
        Me.Cir1.Text = "Cir1"
        Me.Cir1.TextColor = System.Drawing.Color.Black
        Me.Cir1.TextFont = New System.Drawing.Font("Arial", 10.0!)
        '
        'ProForm1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(121, 106)
        Me.Controls.Add(Me.Cir1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ProForm1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "进度"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Cir1 As CircularProgressBar
    Private WithEvents Timer1 As System.Windows.Forms.Timer
End Class
