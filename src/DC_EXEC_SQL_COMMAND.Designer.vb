<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DC_EXEC_SQL_COMMAND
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DC_EXEC_SQL_COMMAND))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Panel_Wait = New System.Windows.Forms.Panel()
        Me.LinkLabel_SS = New System.Windows.Forms.LinkLabel()
        Me.PictureBox_SS = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel_Wait.SuspendLayout()
        CType(Me.PictureBox_SS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(14, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(520, 150)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 26)
        Me.Button1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(295, 37)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "ERROR, click here to see the Error.log file"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'BackgroundWorker
        '
        Me.BackgroundWorker.WorkerReportsProgress = True
        Me.BackgroundWorker.WorkerSupportsCancellation = True
        '
        'NotifyIcon
        '
        Me.NotifyIcon.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon.BalloonTipText = "BrateVik -EXEC SQL COMMAND"
        Me.NotifyIcon.BalloonTipTitle = "Execution of SQL commands...Please wait...!"
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        Me.NotifyIcon.Text = "SS-EXEC SQL COMMAND"
        Me.NotifyIcon.Visible = True
        '
        'Panel_Wait
        '
        Me.Panel_Wait.BackColor = System.Drawing.Color.White
        Me.Panel_Wait.Controls.Add(Me.Label2)
        Me.Panel_Wait.Controls.Add(Me.PictureBox1)
        Me.Panel_Wait.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Wait.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel_Wait.Name = "Panel_Wait"
        Me.Panel_Wait.Size = New System.Drawing.Size(413, 88)
        Me.Panel_Wait.TabIndex = 2
        '
        'LinkLabel_SS
        '
        Me.LinkLabel_SS.AutoSize = True
        Me.LinkLabel_SS.Location = New System.Drawing.Point(224, 78)
        Me.LinkLabel_SS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LinkLabel_SS.Name = "LinkLabel_SS"
        Me.LinkLabel_SS.Size = New System.Drawing.Size(187, 15)
        Me.LinkLabel_SS.TabIndex = 3
        Me.LinkLabel_SS.TabStop = True
        Me.LinkLabel_SS.Text = "https://bratevik-hellas.example"
        '
        'PictureBox_SS
        '
        Me.PictureBox_SS.Image = My.Resources.Resources.BrateVik_smal
        Me.PictureBox_SS.Location = New System.Drawing.Point(321, 14)
        Me.PictureBox_SS.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox_SS.Name = "PictureBox_SS"
        Me.PictureBox_SS.Size = New System.Drawing.Size(87, 62)
        Me.PictureBox_SS.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_SS.TabIndex = 2
        Me.PictureBox_SS.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(72, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(250, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Execution of SQL commands...Please wait...!"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Image = My.Resources.Resources.cube2
        Me.PictureBox1.Location = New System.Drawing.Point(3, 4)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(72, 80)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'DC_EXEC_SQL_COMMAND
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(415, 96)
        Me.Controls.Add(Me.LinkLabel_SS)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PictureBox_SS)
        Me.Controls.Add(Me.Panel_Wait)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.Name = "DC_EXEC_SQL_COMMAND"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SS-EXEC SQL COMMAND"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.Panel_Wait.ResumeLayout(False)
        Me.Panel_Wait.PerformLayout()
        CType(Me.PictureBox_SS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents Panel_Wait As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox_SS As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel_SS As System.Windows.Forms.LinkLabel

End Class
