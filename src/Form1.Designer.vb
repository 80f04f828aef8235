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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.trays = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Papers = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Color = New System.Windows.Forms.ComboBox
        Me.Duplex = New System.Windows.Forms.ComboBox
        Me.quality = New System.Windows.Forms.ComboBox
        Me.Orientation = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.AutoRotateCenter = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.PageScaling = New System.Windows.Forms.ComboBox
        Me.SortInTrays = New System.Windows.Forms.CheckBox
        Me.NoSizing = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(443, 32)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(128, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(12, 32)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(414, 21)
        Me.ComboBox2.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Installed Printer:"
        '
        'trays
        '
        Me.trays.FormattingEnabled = True
        Me.trays.Location = New System.Drawing.Point(15, 88)
        Me.trays.Name = "trays"
        Me.trays.Size = New System.Drawing.Size(196, 21)
        Me.trays.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Printer Trays:"
        '
        'Papers
        '
        Me.Papers.FormattingEnabled = True
        Me.Papers.Location = New System.Drawing.Point(230, 88)
        Me.Papers.Name = "Papers"
        Me.Papers.Size = New System.Drawing.Size(196, 21)
        Me.Papers.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(227, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Paper Sizes:"
        '
        'Color
        '
        Me.Color.FormattingEnabled = True
        Me.Color.Location = New System.Drawing.Point(15, 144)
        Me.Color.Name = "Color"
        Me.Color.Size = New System.Drawing.Size(121, 21)
        Me.Color.TabIndex = 8
        '
        'Duplex
        '
        Me.Duplex.FormattingEnabled = True
        Me.Duplex.Location = New System.Drawing.Point(159, 144)
        Me.Duplex.Name = "Duplex"
        Me.Duplex.Size = New System.Drawing.Size(121, 21)
        Me.Duplex.TabIndex = 9
        '
        'quality
        '
        Me.quality.FormattingEnabled = True
        Me.quality.Location = New System.Drawing.Point(305, 144)
        Me.quality.Name = "quality"
        Me.quality.Size = New System.Drawing.Size(121, 21)
        Me.quality.TabIndex = 10
        '
        'Orientation
        '
        Me.Orientation.FormattingEnabled = True
        Me.Orientation.Location = New System.Drawing.Point(443, 144)
        Me.Orientation.Name = "Orientation"
        Me.Orientation.Size = New System.Drawing.Size(128, 21)
        Me.Orientation.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Color:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(156, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Duplex:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(304, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 13)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Quality:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(440, 128)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Orientation:"
        '
        'AutoRotateCenter
        '
        Me.AutoRotateCenter.AutoSize = True
        Me.AutoRotateCenter.Location = New System.Drawing.Point(15, 194)
        Me.AutoRotateCenter.Name = "AutoRotateCenter"
        Me.AutoRotateCenter.Size = New System.Drawing.Size(163, 17)
        Me.AutoRotateCenter.TabIndex = 16
        Me.AutoRotateCenter.Text = "Automatic Rotate and Center"
        Me.AutoRotateCenter.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(440, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Page Scaling:"
        '
        'PageScaling
        '
        Me.PageScaling.FormattingEnabled = True
        Me.PageScaling.Location = New System.Drawing.Point(445, 88)
        Me.PageScaling.Name = "PageScaling"
        Me.PageScaling.Size = New System.Drawing.Size(126, 21)
        Me.PageScaling.TabIndex = 18
        '
        'SortInTrays
        '
        Me.SortInTrays.AutoSize = True
        Me.SortInTrays.Location = New System.Drawing.Point(443, 194)
        Me.SortInTrays.Name = "SortInTrays"
        Me.SortInTrays.Size = New System.Drawing.Size(136, 17)
        Me.SortInTrays.TabIndex = 19
        Me.SortInTrays.Text = "Automatic choose trays"
        Me.SortInTrays.UseVisualStyleBackColor = True
        '
        'NoSizing
        '
        Me.NoSizing.AutoSize = True
        Me.NoSizing.Location = New System.Drawing.Point(230, 194)
        Me.NoSizing.Name = "NoSizing"
        Me.NoSizing.Size = New System.Drawing.Size(121, 17)
        Me.NoSizing.TabIndex = 20
        Me.NoSizing.Text = "Disable ALL resizing"
        Me.NoSizing.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(588, 234)
        Me.Controls.Add(Me.NoSizing)
        Me.Controls.Add(Me.SortInTrays)
        Me.Controls.Add(Me.PageScaling)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.AutoRotateCenter)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Orientation)
        Me.Controls.Add(Me.quality)
        Me.Controls.Add(Me.Duplex)
        Me.Controls.Add(Me.Color)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Papers)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.trays)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "Selravio Autoprint Printer Config"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents trays As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Papers As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Color As System.Windows.Forms.ComboBox
    Friend WithEvents Duplex As System.Windows.Forms.ComboBox
    Friend WithEvents quality As System.Windows.Forms.ComboBox
    Friend WithEvents Orientation As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents AutoRotateCenter As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PageScaling As System.Windows.Forms.ComboBox
    Friend WithEvents SortInTrays As System.Windows.Forms.CheckBox
    Friend WithEvents NoSizing As System.Windows.Forms.CheckBox

End Class
