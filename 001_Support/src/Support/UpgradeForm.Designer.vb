Namespace Support
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpgradeForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpgradeForm))
        Me.txtUpgrade = New System.Windows.Forms.RichTextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.img = New System.Windows.Forms.PictureBox()
        Me.img10 = New System.Windows.Forms.PictureBox()
        CType(Me.img, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtUpgrade
        '
        Me.txtUpgrade.BackColor = System.Drawing.Color.White
        Me.txtUpgrade.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtUpgrade.Location = New System.Drawing.Point(2, 6)
        Me.txtUpgrade.Name = "txtUpgrade"
        Me.txtUpgrade.ReadOnly = True
        Me.txtUpgrade.Size = New System.Drawing.Size(389, 224)
        Me.txtUpgrade.TabIndex = 0
        Me.txtUpgrade.Text = ""
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(207, 236)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(177, 20)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = ""
        Me.Button2.UseVisualStyleBackColor = True
        '
        'img
        '
        Me.img.Cursor = System.Windows.Forms.Cursors.Hand
        Me.img.Image = CType(resources.GetObject("img.Image"), System.Drawing.Image)
        Me.img.Location = New System.Drawing.Point(308, 186)
        Me.img.Name = ""
        Me.img.Size = New System.Drawing.Size(76, 44)
        Me.img.TabIndex = 3
        Me.img.TabStop = False
        '
        'img10
        '
        Me.img10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.img10.Image = CType(resources.GetObject("img10.Image"), System.Drawing.Image)
        Me.img10.Location = New System.Drawing.Point(220, 186)
        Me.img10.Name = ""
        Me.img10.Size = New System.Drawing.Size(76, 44)
        Me.img10.TabIndex = 5
        Me.img10.TabStop = False
        Me.img10.Visible = False
        '
        'UpgradeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(396, 261)
        Me.Controls.Add(Me.img10)
        Me.Controls.Add(Me.img)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.txtUpgrade)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = ""
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = ""
        CType(Me.img, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtUpgrade As System.Windows.Forms.RichTextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents img As System.Windows.Forms.PictureBox
    Friend WithEvents img10 As System.Windows.Forms.PictureBox
End Class
End Namespace
