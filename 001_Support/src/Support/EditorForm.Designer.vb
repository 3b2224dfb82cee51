Namespace Support
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditorForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditorForm))
        Me.rtfBox = New System.Windows.Forms.RichTextBox()
        Me.pnlFont = New System.Windows.Forms.Panel()
        Me.rdbLarge = New System.Windows.Forms.RadioButton()
        Me.rbtMedium = New System.Windows.Forms.RadioButton()
        Me.rbtSmall = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnColor = New System.Windows.Forms.Button()
        Me.btnUnderline = New System.Windows.Forms.Button()
        Me.btnItalic = New System.Windows.Forms.Button()
        Me.btnBold = New System.Windows.Forms.Button()
        Me.btnSubmit = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.lblKey = New System.Windows.Forms.Label()
        Me.btnAddAsNew = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.pnlFont.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtfBox
        '
        Me.rtfBox.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfBox.Location = New System.Drawing.Point(4, 57)
        Me.rtfBox.Name = "rtfBox"
        Me.rtfBox.Size = New System.Drawing.Size(366, 88)
        Me.rtfBox.TabIndex = 9
        Me.rtfBox.Text = ""
        '
        'pnlFont
        '
        Me.pnlFont.Controls.Add(Me.rdbLarge)
        Me.pnlFont.Controls.Add(Me.rbtMedium)
        Me.pnlFont.Controls.Add(Me.rbtSmall)
        Me.pnlFont.Controls.Add(Me.Label6)
        Me.pnlFont.Controls.Add(Me.btnColor)
        Me.pnlFont.Controls.Add(Me.btnUnderline)
        Me.pnlFont.Controls.Add(Me.btnItalic)
        Me.pnlFont.Controls.Add(Me.btnBold)
        Me.pnlFont.Location = New System.Drawing.Point(7, 7)
        Me.pnlFont.Name = "pnlFont"
        Me.pnlFont.Size = New System.Drawing.Size(363, 20)
        Me.pnlFont.TabIndex = 14
        '
        'rdbLarge
        '
        Me.rdbLarge.AutoSize = True
        Me.rdbLarge.Location = New System.Drawing.Point(310, 1)
        Me.rdbLarge.Name = "rdbLarge"
        Me.rdbLarge.Size = New System.Drawing.Size(31, 17)
        Me.rdbLarge.TabIndex = 7
        Me.rdbLarge.Text = ""
        Me.rdbLarge.UseVisualStyleBackColor = True
        '
        'rbtMedium
        '
        Me.rbtMedium.AutoSize = True
        Me.rbtMedium.Checked = True
        Me.rbtMedium.Location = New System.Drawing.Point(269, 1)
        Me.rbtMedium.Name = "rbtMedium"
        Me.rbtMedium.Size = New System.Drawing.Size(34, 17)
        Me.rbtMedium.TabIndex = 6
        Me.rbtMedium.TabStop = True
        Me.rbtMedium.Text = ""
        Me.rbtMedium.UseVisualStyleBackColor = True
        '
        'rbtSmall
        '
        Me.rbtSmall.AutoSize = True
        Me.rbtSmall.Location = New System.Drawing.Point(231, 1)
        Me.rbtSmall.Name = "rbtSmall"
        Me.rbtSmall.Size = New System.Drawing.Size(32, 17)
        Me.rbtSmall.TabIndex = 5
        Me.rbtSmall.Text = ""
        Me.rbtSmall.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(198, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = ""
        '
        'btnColor
        '
        Me.btnColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(94, Byte), Integer), CType(CType(13, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.btnColor.Location = New System.Drawing.Point(84, -1)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(42, 21)
        Me.btnColor.TabIndex = 4
        Me.btnColor.UseVisualStyleBackColor = False
        '
        'btnUnderline
        '
        Me.btnUnderline.Image = CType(resources.GetObject("btnUnderline.Image"), System.Drawing.Image)
        Me.btnUnderline.Location = New System.Drawing.Point(56, 0)
        Me.btnUnderline.Name = "btnUnderline"
        Me.btnUnderline.Size = New System.Drawing.Size(22, 20)
        Me.btnUnderline.TabIndex = 3
        Me.btnUnderline.UseVisualStyleBackColor = True
        '
        'btnItalic
        '
        Me.btnItalic.Image = CType(resources.GetObject("btnItalic.Image"), System.Drawing.Image)
        Me.btnItalic.Location = New System.Drawing.Point(28, 0)
        Me.btnItalic.Name = "btnItalic"
        Me.btnItalic.Size = New System.Drawing.Size(22, 20)
        Me.btnItalic.TabIndex = 2
        Me.btnItalic.UseVisualStyleBackColor = True
        '
        'btnBold
        '
        Me.btnBold.Image = CType(resources.GetObject("btnBold.Image"), System.Drawing.Image)
        Me.btnBold.Location = New System.Drawing.Point(0, 0)
        Me.btnBold.Name = "btnBold"
        Me.btnBold.Size = New System.Drawing.Size(22, 20)
        Me.btnBold.TabIndex = 1
        Me.btnBold.UseVisualStyleBackColor = True
        '
        'btnSubmit
        '
        Me.btnSubmit.Location = New System.Drawing.Point(4, 146)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(53, 22)
        Me.btnSubmit.TabIndex = 10
        Me.btnSubmit.Text = ""
        Me.btnSubmit.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(308, 146)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(62, 22)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNote.Location = New System.Drawing.Point(7, 173)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(0, 13)
        Me.lblNote.TabIndex = 19
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtKey)
        Me.Panel1.Controls.Add(Me.lblKey)
        Me.Panel1.Location = New System.Drawing.Point(6, 29)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(363, 26)
        Me.Panel1.TabIndex = 20
        '
        'txtKey
        '
        Me.txtKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKey.Location = New System.Drawing.Point(85, 1)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(247, 20)
        Me.txtKey.TabIndex = 1
        '
        'lblKey
        '
        Me.lblKey.AutoSize = True
        Me.lblKey.Location = New System.Drawing.Point(4, 4)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(71, 13)
        Me.lblKey.TabIndex = 0
        Me.lblKey.Text = ""
        '
        'btnAddAsNew
        '
        Me.btnAddAsNew.Location = New System.Drawing.Point(63, 146)
        Me.btnAddAsNew.Name = "btnAddAsNew"
        Me.btnAddAsNew.Size = New System.Drawing.Size(82, 22)
        Me.btnAddAsNew.TabIndex = 21
        Me.btnAddAsNew.Text = ""
        Me.btnAddAsNew.UseVisualStyleBackColor = True
        Me.btnAddAsNew.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(162, 145)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(46, 23)
        Me.Button1.TabIndex = 22
        Me.Button1.Text = ""
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'EditorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(373, 197)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnAddAsNew)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.rtfBox)
        Me.Controls.Add(Me.pnlFont)
        Me.Controls.Add(Me.btnSubmit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "EditorForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = ""
        Me.pnlFont.ResumeLayout(False)
        Me.pnlFont.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rtfBox As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlFont As System.Windows.Forms.Panel
    Friend WithEvents rdbLarge As System.Windows.Forms.RadioButton
    Friend WithEvents rbtMedium As System.Windows.Forms.RadioButton
    Friend WithEvents rbtSmall As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents btnUnderline As System.Windows.Forms.Button
    Friend WithEvents btnItalic As System.Windows.Forms.Button
    Friend WithEvents btnBold As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents btnAddAsNew As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
End Namespace
