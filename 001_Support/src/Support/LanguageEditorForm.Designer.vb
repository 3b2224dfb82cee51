Namespace Support
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LanguageEditorForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LanguageEditorForm))
        Me.pnlFont = New System.Windows.Forms.Panel()
        Me.rdbLarge = New System.Windows.Forms.RadioButton()
        Me.rbtMedium = New System.Windows.Forms.RadioButton()
        Me.rbtSmall = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnColor = New System.Windows.Forms.Button()
        Me.btnUnderline = New System.Windows.Forms.Button()
        Me.btnItalic = New System.Windows.Forms.Button()
        Me.btnBold = New System.Windows.Forms.Button()
        Me.btnLangSave = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtLangId = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rtfLanguage = New System.Windows.Forms.RichTextBox()
        Me.pnlFont.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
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
        Me.btnColor.BackColor = System.Drawing.Color.Black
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
        'btnLangSave
        '
        Me.btnLangSave.Location = New System.Drawing.Point(4, 146)
        Me.btnLangSave.Name = "btnLangSave"
        Me.btnLangSave.Size = New System.Drawing.Size(82, 22)
        Me.btnLangSave.TabIndex = 10
        Me.btnLangSave.Text = ""
        Me.btnLangSave.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(265, 146)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(105, 22)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = ""
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(-3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = ""
        '
        'txtLangId
        '
        Me.txtLangId.Location = New System.Drawing.Point(86, 0)
        Me.txtLangId.Name = "txtLangId"
        Me.txtLangId.Size = New System.Drawing.Size(275, 20)
        Me.txtLangId.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtLangId)
        Me.Panel1.Location = New System.Drawing.Point(5, 29)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(364, 22)
        Me.Panel1.TabIndex = 18
        '
        'rtfLanguage
        '
        Me.rtfLanguage.Location = New System.Drawing.Point(4, 55)
        Me.rtfLanguage.Name = "rtfLanguage"
        Me.rtfLanguage.Size = New System.Drawing.Size(365, 85)
        Me.rtfLanguage.TabIndex = 19
        Me.rtfLanguage.Text = ""
        '
        'LanguageEditorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(373, 169)
        Me.Controls.Add(Me.rtfLanguage)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.pnlFont)
        Me.Controls.Add(Me.btnLangSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "LanguageEditorForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = ""
        Me.pnlFont.ResumeLayout(False)
        Me.pnlFont.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlFont As System.Windows.Forms.Panel
    Friend WithEvents rdbLarge As System.Windows.Forms.RadioButton
    Friend WithEvents rbtMedium As System.Windows.Forms.RadioButton
    Friend WithEvents rbtSmall As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents btnUnderline As System.Windows.Forms.Button
    Friend WithEvents btnItalic As System.Windows.Forms.Button
    Friend WithEvents btnBold As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLangId As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents btnLangSave As System.Windows.Forms.Button
    Friend WithEvents rtfLanguage As System.Windows.Forms.RichTextBox
End Class
End Namespace
