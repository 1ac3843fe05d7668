<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnDemo = New System.Windows.Forms.Button
        Me.lstboxMsg = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'btnDemo
        '
        Me.btnDemo.Location = New System.Drawing.Point(144, 254)
        Me.btnDemo.Name = "btnDemo"
        Me.btnDemo.Size = New System.Drawing.Size(155, 24)
        Me.btnDemo.TabIndex = 0
        Me.btnDemo.Text = "Demo"
        Me.btnDemo.UseVisualStyleBackColor = True
        '
        'lstboxMsg
        '
        Me.lstboxMsg.FormattingEnabled = True
        Me.lstboxMsg.ItemHeight = 12
        Me.lstboxMsg.Location = New System.Drawing.Point(19, 28)
        Me.lstboxMsg.Name = "lstboxMsg"
        Me.lstboxMsg.Size = New System.Drawing.Size(427, 196)
        Me.lstboxMsg.TabIndex = 1
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 305)
        Me.Controls.Add(Me.lstboxMsg)
        Me.Controls.Add(Me.btnDemo)
        Me.Name = "FormMain"
        Me.Text = "NOX2 Test"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDemo As System.Windows.Forms.Button
    Friend WithEvents lstboxMsg As System.Windows.Forms.ListBox

End Class
