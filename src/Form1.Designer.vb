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
        Me.WriteBox = New System.Windows.Forms.GroupBox()
        Me.StringButton = New System.Windows.Forms.RadioButton()
        Me.FloatButton = New System.Windows.Forms.RadioButton()
        Me.Int32Button = New System.Windows.Forms.RadioButton()
        Me.ByteButton = New System.Windows.Forms.RadioButton()
        Me.ReadButton = New System.Windows.Forms.Button()
        Me.WriteButton = New System.Windows.Forms.Button()
        Me.WValue = New System.Windows.Forms.Label()
        Me.WProp = New System.Windows.Forms.Label()
        Me.WValText = New System.Windows.Forms.TextBox()
        Me.WPropText = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SirenBox = New System.Windows.Forms.CheckBox()
        Me.KphBox = New System.Windows.Forms.CheckBox()
        Me.LightsBox = New System.Windows.Forms.CheckBox()
        Me.WaterBox = New System.Windows.Forms.CheckBox()
        Me.StartMM2Button = New System.Windows.Forms.Button()
        Me.CommandLineText = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PCarsBox = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.TrainBox = New System.Windows.Forms.CheckBox()
        Me.WriteBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'WriteBox
        '
        Me.WriteBox.Controls.Add(Me.StringButton)
        Me.WriteBox.Controls.Add(Me.FloatButton)
        Me.WriteBox.Controls.Add(Me.Int32Button)
        Me.WriteBox.Controls.Add(Me.ByteButton)
        Me.WriteBox.Controls.Add(Me.ReadButton)
        Me.WriteBox.Controls.Add(Me.WriteButton)
        Me.WriteBox.Controls.Add(Me.WValue)
        Me.WriteBox.Controls.Add(Me.WProp)
        Me.WriteBox.Controls.Add(Me.WValText)
        Me.WriteBox.Controls.Add(Me.WPropText)
        Me.WriteBox.Location = New System.Drawing.Point(12, 10)
        Me.WriteBox.Name = "WriteBox"
        Me.WriteBox.Size = New System.Drawing.Size(409, 80)
        Me.WriteBox.TabIndex = 0
        Me.WriteBox.TabStop = False
        Me.WriteBox.Text = "Memory inspector"
        '
        'StringButton
        '
        Me.StringButton.AutoSize = True
        Me.StringButton.Location = New System.Drawing.Point(338, 42)
        Me.StringButton.Name = "StringButton"
        Me.StringButton.Size = New System.Drawing.Size(52, 17)
        Me.StringButton.TabIndex = 9
        Me.StringButton.TabStop = True
        Me.StringButton.Text = "String"
        Me.StringButton.UseVisualStyleBackColor = True
        '
        'FloatButton
        '
        Me.FloatButton.AutoSize = True
        Me.FloatButton.Location = New System.Drawing.Point(275, 42)
        Me.FloatButton.Name = "FloatButton"
        Me.FloatButton.Size = New System.Drawing.Size(48, 17)
        Me.FloatButton.TabIndex = 8
        Me.FloatButton.TabStop = True
        Me.FloatButton.Text = "Float"
        Me.FloatButton.UseVisualStyleBackColor = True
        '
        'Int32Button
        '
        Me.Int32Button.AutoSize = True
        Me.Int32Button.Location = New System.Drawing.Point(338, 20)
        Me.Int32Button.Name = "Int32Button"
        Me.Int32Button.Size = New System.Drawing.Size(49, 17)
        Me.Int32Button.TabIndex = 7
        Me.Int32Button.TabStop = True
        Me.Int32Button.Text = "Int32"
        Me.Int32Button.UseVisualStyleBackColor = True
        '
        'ByteButton
        '
        Me.ByteButton.AutoSize = True
        Me.ByteButton.Location = New System.Drawing.Point(275, 20)
        Me.ByteButton.Name = "ByteButton"
        Me.ByteButton.Size = New System.Drawing.Size(46, 17)
        Me.ByteButton.TabIndex = 6
        Me.ByteButton.TabStop = True
        Me.ByteButton.Text = "Byte"
        Me.ByteButton.UseVisualStyleBackColor = True
        '
        'ReadButton
        '
        Me.ReadButton.Location = New System.Drawing.Point(169, 42)
        Me.ReadButton.Name = "ReadButton"
        Me.ReadButton.Size = New System.Drawing.Size(75, 23)
        Me.ReadButton.TabIndex = 5
        Me.ReadButton.Text = "Read"
        Me.ReadButton.UseVisualStyleBackColor = True
        '
        'WriteButton
        '
        Me.WriteButton.Location = New System.Drawing.Point(170, 16)
        Me.WriteButton.Name = "WriteButton"
        Me.WriteButton.Size = New System.Drawing.Size(75, 23)
        Me.WriteButton.TabIndex = 4
        Me.WriteButton.Text = "Write"
        Me.WriteButton.UseVisualStyleBackColor = True
        '
        'WValue
        '
        Me.WValue.AutoSize = True
        Me.WValue.Location = New System.Drawing.Point(113, 48)
        Me.WValue.Name = "WValue"
        Me.WValue.Size = New System.Drawing.Size(34, 13)
        Me.WValue.TabIndex = 3
        Me.WValue.Text = "Value"
        '
        'WProp
        '
        Me.WProp.AutoSize = True
        Me.WProp.Location = New System.Drawing.Point(113, 22)
        Me.WProp.Name = "WProp"
        Me.WProp.Size = New System.Drawing.Size(45, 13)
        Me.WProp.TabIndex = 2
        Me.WProp.Text = "Address"
        '
        'WValText
        '
        Me.WValText.Location = New System.Drawing.Point(6, 45)
        Me.WValText.Name = "WValText"
        Me.WValText.Size = New System.Drawing.Size(100, 20)
        Me.WValText.TabIndex = 1
        '
        'WPropText
        '
        Me.WPropText.Location = New System.Drawing.Point(6, 19)
        Me.WPropText.Name = "WPropText"
        Me.WPropText.Size = New System.Drawing.Size(100, 20)
        Me.WPropText.TabIndex = 0
        '
        'SirenBox
        '
        Me.SirenBox.AutoSize = True
        Me.SirenBox.Location = New System.Drawing.Point(18, 97)
        Me.SirenBox.Name = "SirenBox"
        Me.SirenBox.Size = New System.Drawing.Size(147, 17)
        Me.SirenBox.TabIndex = 1
        Me.SirenBox.Text = "Custom siren for each city"
        Me.SirenBox.UseVisualStyleBackColor = True
        '
        'KphBox
        '
        Me.KphBox.AutoSize = True
        Me.KphBox.Location = New System.Drawing.Point(18, 120)
        Me.KphBox.Name = "KphBox"
        Me.KphBox.Size = New System.Drawing.Size(87, 17)
        Me.KphBox.TabIndex = 2
        Me.KphBox.Text = "MPH to KPH"
        Me.KphBox.UseVisualStyleBackColor = True
        '
        'LightsBox
        '
        Me.LightsBox.AutoSize = True
        Me.LightsBox.Location = New System.Drawing.Point(171, 141)
        Me.LightsBox.Name = "LightsBox"
        Me.LightsBox.Size = New System.Drawing.Size(144, 17)
        Me.LightsBox.TabIndex = 3
        Me.LightsBox.Text = "Turn on/off lights ingame"
        Me.LightsBox.UseVisualStyleBackColor = True
        Me.LightsBox.Visible = False
        '
        'WaterBox
        '
        Me.WaterBox.AutoSize = True
        Me.WaterBox.Location = New System.Drawing.Point(171, 97)
        Me.WaterBox.Name = "WaterBox"
        Me.WaterBox.Size = New System.Drawing.Size(121, 17)
        Me.WaterBox.TabIndex = 4
        Me.WaterBox.Text = "Multiple water levels"
        Me.WaterBox.UseVisualStyleBackColor = True
        '
        'StartMM2Button
        '
        Me.StartMM2Button.Location = New System.Drawing.Point(346, 169)
        Me.StartMM2Button.Name = "StartMM2Button"
        Me.StartMM2Button.Size = New System.Drawing.Size(75, 23)
        Me.StartMM2Button.TabIndex = 5
        Me.StartMM2Button.Text = "Start MM2"
        Me.StartMM2Button.UseVisualStyleBackColor = True
        '
        'CommandLineText
        '
        Me.CommandLineText.Location = New System.Drawing.Point(12, 169)
        Me.CommandLineText.Name = "CommandLineText"
        Me.CommandLineText.Size = New System.Drawing.Size(171, 20)
        Me.CommandLineText.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(189, 172)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Command line arguments"
        '
        'PCarsBox
        '
        Me.PCarsBox.AutoSize = True
        Me.PCarsBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PCarsBox.Location = New System.Drawing.Point(18, 143)
        Me.PCarsBox.Name = "PCarsBox"
        Me.PCarsBox.Size = New System.Drawing.Size(136, 14)
        Me.PCarsBox.TabIndex = 8
        Me.PCarsBox.Text = "Custom parked cars for each city"
        Me.PCarsBox.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(338, 97)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(79, 17)
        Me.CheckBox2.TabIndex = 9
        Me.CheckBox2.Text = "Cheat Chat"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Visible = False
        '
        'TrainBox
        '
        Me.TrainBox.AutoSize = True
        Me.TrainBox.Location = New System.Drawing.Point(171, 120)
        Me.TrainBox.Name = "TrainBox"
        Me.TrainBox.Size = New System.Drawing.Size(122, 17)
        Me.TrainBox.TabIndex = 10
        Me.TrainBox.Text = "Custom Train Sound"
        Me.TrainBox.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(429, 197)
        Me.Controls.Add(Me.TrainBox)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.PCarsBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CommandLineText)
        Me.Controls.Add(Me.StartMM2Button)
        Me.Controls.Add(Me.WaterBox)
        Me.Controls.Add(Me.LightsBox)
        Me.Controls.Add(Me.KphBox)
        Me.Controls.Add(Me.SirenBox)
        Me.Controls.Add(Me.WriteBox)
        Me.Name = "Form1"
        Me.Text = "MM2Hack"
        Me.WriteBox.ResumeLayout(False)
        Me.WriteBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WriteBox As System.Windows.Forms.GroupBox
    Friend WithEvents WValue As System.Windows.Forms.Label
    Friend WithEvents WProp As System.Windows.Forms.Label
    Friend WithEvents WValText As System.Windows.Forms.TextBox
    Friend WithEvents WPropText As System.Windows.Forms.TextBox
    Friend WithEvents WriteButton As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents StringButton As System.Windows.Forms.RadioButton
    Friend WithEvents FloatButton As System.Windows.Forms.RadioButton
    Friend WithEvents Int32Button As System.Windows.Forms.RadioButton
    Friend WithEvents ByteButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReadButton As System.Windows.Forms.Button
    Friend WithEvents SirenBox As System.Windows.Forms.CheckBox
    Friend WithEvents KphBox As System.Windows.Forms.CheckBox
    Friend WithEvents LightsBox As System.Windows.Forms.CheckBox
    Friend WithEvents WaterBox As System.Windows.Forms.CheckBox
    Friend WithEvents StartMM2Button As System.Windows.Forms.Button
    Friend WithEvents CommandLineText As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PCarsBox As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TrainBox As System.Windows.Forms.CheckBox

End Class
