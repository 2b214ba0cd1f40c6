Namespace WorldMap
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
        Me.NButton1 = New Nevron.UI.WinForm.Controls.NButton
        Me.NDrawingView1 = New Nevron.Diagram.WinForm.NDrawingView
        Me.NDrawingDocument1 = New Nevron.Diagram.NDrawingDocument
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'NButton1
        '
        Me.NButton1.Location = New System.Drawing.Point(253, 14)
        Me.NButton1.Name = "NButton1"
        Me.NButton1.Size = New System.Drawing.Size(75, 23)
        Me.NButton1.TabIndex = 0
        Me.NButton1.Text = "NButton1"
        '
        'NDrawingView1
        '
        Me.NDrawingView1.AllowDrop = True
        Me.NDrawingView1.DesignTimeState = CType(resources.GetObject("NDrawingView1.DesignTimeState"), Nevron.Diagram.NBinaryState)
        Me.NDrawingView1.Document = Me.NDrawingDocument1
        Me.NDrawingView1.Location = New System.Drawing.Point(12, 63)
        Me.NDrawingView1.Name = "NDrawingView1"
        Me.NDrawingView1.Size = New System.Drawing.Size(884, 428)
        Me.NDrawingView1.TabIndex = 1
        Me.NDrawingView1.Text = "NDrawingView1"
        '
        'NDrawingDocument1
        '
        Me.NDrawingDocument1.DesignTimeState = CType(resources.GetObject("NDrawingDocument1.DesignTimeState"), Nevron.Diagram.NBinaryState)
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(388, 17)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 2
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(908, 503)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.NDrawingView1)
        Me.Controls.Add(Me.NButton1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NButton1 As Nevron.UI.WinForm.Controls.NButton
    Friend WithEvents NDrawingView1 As Nevron.Diagram.WinForm.NDrawingView
    Friend WithEvents NDrawingDocument1 As Nevron.Diagram.NDrawingDocument
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

End Class
End Namespace
