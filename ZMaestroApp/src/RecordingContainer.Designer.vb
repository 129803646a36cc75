<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RecordingContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GraphiteLabel2 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.GraphiteLabel3 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblStart = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblTime = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.HeadingControl1 = New HeadingControl()
        Me.GraphitePanel1 = New GalneRia.GraphiteStyle.GraphitePanel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GraphitePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.HeadingControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GraphitePanel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(720, 403)
        Me.SplitContainer1.SplitterDistance = 225
        Me.SplitContainer1.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GraphiteLabel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.GraphiteLabel3, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStart, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTime, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(15, 31)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(134, 46)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'GraphiteLabel2
        '
        Me.GraphiteLabel2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.GraphiteLabel2.AutoSize = True
        Me.GraphiteLabel2.Location = New System.Drawing.Point(5, 28)
        Me.GraphiteLabel2.Margin = New System.Windows.Forms.Padding(5)
        Me.GraphiteLabel2.Name = "GraphiteLabel2"
        Me.GraphiteLabel2.Size = New System.Drawing.Size(57, 13)
        Me.GraphiteLabel2.TabIndex = 5
        Me.GraphiteLabel2.Text = "Recorded:"
        '
        'GraphiteLabel3
        '
        Me.GraphiteLabel3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.GraphiteLabel3.AutoSize = True
        Me.GraphiteLabel3.Location = New System.Drawing.Point(8, 5)
        Me.GraphiteLabel3.Margin = New System.Windows.Forms.Padding(5)
        Me.GraphiteLabel3.Name = "GraphiteLabel3"
        Me.GraphiteLabel3.Size = New System.Drawing.Size(54, 13)
        Me.GraphiteLabel3.TabIndex = 6
        Me.GraphiteLabel3.Text = "Start time:"
        '
        'lblStart
        '
        Me.lblStart.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(72, 5)
        Me.lblStart.Margin = New System.Windows.Forms.Padding(5)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(49, 13)
        Me.lblStart.TabIndex = 7
        Me.lblStart.Text = "00:00:00"
        '
        'lblTime
        '
        Me.lblTime.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTime.AutoSize = True
        Me.lblTime.Location = New System.Drawing.Point(72, 28)
        Me.lblTime.Margin = New System.Windows.Forms.Padding(5)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(49, 13)
        Me.lblTime.TabIndex = 8
        Me.lblTime.Text = "00:00:00"
        '
        'HeadingControl1
        '
        Me.HeadingControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingControl1.Location = New System.Drawing.Point(0, 0)
        Me.HeadingControl1.Name = "HeadingControl1"
        Me.HeadingControl1.Size = New System.Drawing.Size(225, 25)
        Me.HeadingControl1.TabIndex = 0
        Me.HeadingControl1.Text = "Recording"
        '
        'GraphitePanel1
        '
        Me.GraphitePanel1.Controls.Add(Me.FlowLayoutPanel1)
        Me.GraphitePanel1.DisplayMode = GalneRia.GraphiteStyle.GraphiteBorderStyle.WorkspaceInactive
        Me.GraphitePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GraphitePanel1.Location = New System.Drawing.Point(0, 0)
        Me.GraphitePanel1.Name = "GraphitePanel1"
        Me.GraphitePanel1.Padding = New System.Windows.Forms.Padding(10)
        Me.GraphitePanel1.Size = New System.Drawing.Size(491, 403)
        Me.GraphitePanel1.TabIndex = 0
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(10, 10)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(20)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(471, 383)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'RecordingContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "RecordingContainer"
        Me.Size = New System.Drawing.Size(720, 403)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GraphitePanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GraphiteLabel2 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents GraphiteLabel3 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblStart As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblTime As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents HeadingControl1 As HeadingControl
    Friend WithEvents GraphitePanel1 As GalneRia.GraphiteStyle.GraphitePanel
End Class
