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
        Me.ButtonMakeOrder = New System.Windows.Forms.Button
        Me.ButtonBrowse = New System.Windows.Forms.Button
        Me.txtInputCSVFile = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'ButtonMakeOrder
        '
        Me.ButtonMakeOrder.Location = New System.Drawing.Point(227, 40)
        Me.ButtonMakeOrder.Name = "ButtonMakeOrder"
        Me.ButtonMakeOrder.Size = New System.Drawing.Size(99, 23)
        Me.ButtonMakeOrder.TabIndex = 0
        Me.ButtonMakeOrder.Text = "Tee tellimuse fail"
        Me.ButtonMakeOrder.UseVisualStyleBackColor = True
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.Location = New System.Drawing.Point(227, 14)
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.Size = New System.Drawing.Size(99, 23)
        Me.ButtonBrowse.TabIndex = 1
        Me.ButtonBrowse.Text = "..."
        Me.ButtonBrowse.UseVisualStyleBackColor = True
        '
        'txtInputCSVFile
        '
        Me.txtInputCSVFile.Location = New System.Drawing.Point(12, 14)
        Me.txtInputCSVFile.Name = "txtInputCSVFile"
        Me.txtInputCSVFile.Size = New System.Drawing.Size(209, 20)
        Me.txtInputCSVFile.TabIndex = 2
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 73)
        Me.Controls.Add(Me.txtInputCSVFile)
        Me.Controls.Add(Me.ButtonBrowse)
        Me.Controls.Add(Me.ButtonMakeOrder)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonMakeOrder As System.Windows.Forms.Button
    Friend WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents txtInputCSVFile As System.Windows.Forms.TextBox

End Class
