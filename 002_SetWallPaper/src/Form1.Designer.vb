Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents picWallPaper As PictureBox
    Friend WithEvents picOriginal As PictureBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub _
    InitializeComponent()
        Me.picOriginal = New System.Windows.Forms.PictureBox()
        Me.picWallPaper = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'picOriginal
        '
        Me.picOriginal.Location = New System.Drawing.Point(40, 56)
        Me.picOriginal.Name = "picOriginal"
        Me.picOriginal.TabIndex = 0
        Me.picOriginal.TabStop = False
        '
        'picWallPaper
        '
        Me.picWallPaper.Location = New System.Drawing.Point(152, 200)
        Me.picWallPaper.Name = "picWallPaper"
        Me.picWallPaper.TabIndex = 1
        Me.picWallPaper.TabStop = False
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Controls.Add(Me.picWallPaper)
        Me.Controls.Add(Me.picOriginal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
