<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.DlgColor = New System.Windows.Forms.ColorDialog()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TSlider = New System.Windows.Forms.TrackBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkRun = New System.Windows.Forms.CheckBox()
        Me.lblTrial = New System.Windows.Forms.Label()
        Me.TTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.TSlider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(65, 13)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(190, 34)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Select Colour"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TSlider
        '
        Me.TSlider.Location = New System.Drawing.Point(14, 68)
        Me.TSlider.Margin = New System.Windows.Forms.Padding(2)
        Me.TSlider.Minimum = 1
        Me.TSlider.Name = "TSlider"
        Me.TSlider.Size = New System.Drawing.Size(299, 45)
        Me.TSlider.TabIndex = 2
        Me.TSlider.Value = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Opacity:"
        '
        'chkRun
        '
        Me.chkRun.AutoSize = True
        Me.chkRun.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRun.Location = New System.Drawing.Point(17, 118)
        Me.chkRun.Name = "chkRun"
        Me.chkRun.Size = New System.Drawing.Size(181, 17)
        Me.chkRun.TabIndex = 4
        Me.chkRun.Text = "Run on logon and minimize"
        Me.chkRun.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkRun.UseVisualStyleBackColor = True
        '
        'lblTrial
        '
        Me.lblTrial.AutoSize = True
        Me.lblTrial.Location = New System.Drawing.Point(0, 0)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(104, 13)
        Me.lblTrial.TabIndex = 5
        Me.lblTrial.Text = "TRIAL: 5 Minutes"
        '
        'TTimer
        '
        Me.TTimer.Enabled = True
        Me.TTimer.Interval = 300000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(325, 156)
        Me.Controls.Add(Me.lblTrial)
        Me.Controls.Add(Me.chkRun)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TSlider)
        Me.Controls.Add(Me.Button2)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "tintware.example"
        CType(Me.TSlider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TSlider As System.Windows.Forms.TrackBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkRun As System.Windows.Forms.CheckBox
    Friend WithEvents lblTrial As System.Windows.Forms.Label
    Friend WithEvents TTimer As System.Windows.Forms.Timer

End Class
