Partial Class frmPreview
  Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
  Friend WithEvents picPreview As System.Windows.Forms.PictureBox
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPreview))
    Me.picPreview = New System.Windows.Forms.PictureBox
    Me.SuspendLayout()
    '
    'picPreview
    '
    Me.picPreview.Location = New System.Drawing.Point(0, 0)
    Me.picPreview.Name = "picPreview"
    Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.picPreview.TabIndex = 0
    Me.picPreview.TabStop = False
    '
    'frmPreview
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(292, 273)
    Me.Controls.Add(Me.picPreview)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmPreview"
    Me.Text = "frmPreview"
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
