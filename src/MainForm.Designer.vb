<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.TransportToolStrip = New System.Windows.Forms.ToolStrip
        Me.EjectButton = New System.Windows.Forms.ToolStripButton
        Me.PlayButton = New System.Windows.Forms.ToolStripButton
        Me.PauseButton = New System.Windows.Forms.ToolStripButton
        Me.StopButton = New System.Windows.Forms.ToolStripButton
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.TransportToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'TransportToolStrip
        '
        Me.TransportToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EjectButton, Me.PlayButton, Me.PauseButton, Me.StopButton})
        Me.TransportToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.TransportToolStrip.Name = "TransportToolStrip"
        Me.TransportToolStrip.Size = New System.Drawing.Size(384, 25)
        Me.TransportToolStrip.TabIndex = 0
        '
        'EjectButton
        '
        Me.EjectButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.EjectButton.Image = Global.BassVideoNet.My.Resources.Resources.TransEject
        Me.EjectButton.Name = "EjectButton"
        Me.EjectButton.Text = "Eject"
        '
        'PlayButton
        '
        Me.PlayButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.PlayButton.Image = Global.BassVideoNet.My.Resources.Resources.TransPlay
        Me.PlayButton.Name = "PlayButton"
        Me.PlayButton.Text = "Play"
        '
        'PauseButton
        '
        Me.PauseButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.PauseButton.Image = Global.BassVideoNet.My.Resources.Resources.TransPause
        Me.PauseButton.Name = "PauseButton"
        Me.PauseButton.Text = "Pause"
        '
        'StopButton
        '
        Me.StopButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.StopButton.Image = Global.BassVideoNet.My.Resources.Resources.TransStop
        Me.StopButton.Name = "StopButton"
        Me.StopButton.Text = "Stop"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 61)
        Me.Controls.Add(Me.TransportToolStrip)
        Me.Name = "MainForm"
        Me.Text = "BassVideoNet"
        Me.TransportToolStrip.ResumeLayout(False)
        Me.TransportToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TransportToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents EjectButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PlayButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PauseButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents StopButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog

End Class
