<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OriginalFileEdit = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OriginalFileBrowse = New System.Windows.Forms.Button()
        Me.SignedFileEdit = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SignedFileBrowse = New System.Windows.Forms.Button()
        Me.ButtonSign = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "p7b"
        Me.SaveFileDialog1.Filter = "Signed Files|*.p7b|All files|*.*"
        '
        'OriginalFileEdit
        '
        Me.OriginalFileEdit.Location = New System.Drawing.Point(12, 48)
        Me.OriginalFileEdit.Name = "OriginalFileEdit"
        Me.OriginalFileEdit.Size = New System.Drawing.Size(468, 20)
        Me.OriginalFileEdit.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Read original message from:"
        '
        'OriginalFileBrowse
        '
        Me.OriginalFileBrowse.Location = New System.Drawing.Point(364, 74)
        Me.OriginalFileBrowse.Name = "OriginalFileBrowse"
        Me.OriginalFileBrowse.Size = New System.Drawing.Size(116, 23)
        Me.OriginalFileBrowse.TabIndex = 2
        Me.OriginalFileBrowse.Text = "Browse ..."
        Me.OriginalFileBrowse.UseVisualStyleBackColor = True
        '
        'SignedFileEdit
        '
        Me.SignedFileEdit.Location = New System.Drawing.Point(15, 127)
        Me.SignedFileEdit.Name = "SignedFileEdit"
        Me.SignedFileEdit.Size = New System.Drawing.Size(464, 20)
        Me.SignedFileEdit.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(126, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Save signed message to:"
        '
        'SignedFileBrowse
        '
        Me.SignedFileBrowse.Location = New System.Drawing.Point(364, 156)
        Me.SignedFileBrowse.Name = "SignedFileBrowse"
        Me.SignedFileBrowse.Size = New System.Drawing.Size(114, 23)
        Me.SignedFileBrowse.TabIndex = 5
        Me.SignedFileBrowse.Text = "Browse ..."
        Me.SignedFileBrowse.UseVisualStyleBackColor = True
        '
        'ButtonSign
        '
        Me.ButtonSign.Location = New System.Drawing.Point(167, 205)
        Me.ButtonSign.Name = "ButtonSign"
        Me.ButtonSign.Size = New System.Drawing.Size(155, 22)
        Me.ButtonSign.TabIndex = 6
        Me.ButtonSign.Text = "Sign message"
        Me.ButtonSign.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(505, 247)
        Me.Controls.Add(Me.ButtonSign)
        Me.Controls.Add(Me.SignedFileBrowse)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SignedFileEdit)
        Me.Controls.Add(Me.OriginalFileBrowse)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.OriginalFileEdit)
        Me.Name = "Form1"
        Me.Text = "VB Test Signer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OriginalFileEdit As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OriginalFileBrowse As System.Windows.Forms.Button
    Friend WithEvents SignedFileEdit As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SignedFileBrowse As System.Windows.Forms.Button
    Friend WithEvents ButtonSign As System.Windows.Forms.Button

End Class
