<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
        Me.ConfigTextBox = New System.Windows.Forms.RichTextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ConfigTextBox
        '
        Me.ConfigTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(87, Byte), Integer))
        Me.ConfigTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ConfigTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigTextBox.ForeColor = System.Drawing.Color.White
        Me.ConfigTextBox.Location = New System.Drawing.Point(21, 43)
        Me.ConfigTextBox.Name = "ConfigTextBox"
        Me.ConfigTextBox.Size = New System.Drawing.Size(863, 541)
        Me.ConfigTextBox.TabIndex = 34
        Me.ConfigTextBox.Text = ""
        Me.ConfigTextBox.WordWrap = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(21, 12)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(125, 25)
        Me.Button6.TabIndex = 35
        Me.Button6.Text = "Open Config File"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(82, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(87, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(908, 596)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.ConfigTextBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Form3"
        Me.Text = "GSX"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ConfigTextBox As RichTextBox
    Friend WithEvents Button6 As Button
End Class
