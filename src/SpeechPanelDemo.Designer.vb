<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpeechPanelDemo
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
        Me.SpeechPanel1 = New PrideRo.SpeechPanel
        Me.SuspendLayout()
        '
        'SpeechPanel1
        '
        Me.SpeechPanel1.ConstantButtonHeight = 50
        Me.SpeechPanel1.ConstantButtons = New String() {"Save Data"}
        Me.SpeechPanel1.DataFileName = String.Empty
        Me.SpeechPanel1.Location = New System.Drawing.Point(12, 12)
        Me.SpeechPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpeechPanel1.Name = "SpeechPanel1"
        Me.SpeechPanel1.FullWidthConstantButtons = True
        Me.SpeechPanel1.Size = New System.Drawing.Size(268, 242)
        Me.SpeechPanel1.TabIndex = 0
        '
        'SpeechPanelDemo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(296, 268)
        Me.Controls.Add(Me.SpeechPanel1)
        Me.Name = "SpeechPanelDemo"
        Me.Text = "SpeechPanelDemo"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SpeechPanel1 As PrideRo.SpeechPanel
End Class
