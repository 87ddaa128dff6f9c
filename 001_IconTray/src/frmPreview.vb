Public Class frmPreview

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  ''' <summary>
  ''' Blocks the Resize handler while Load restores the saved bounds. It is cleared just before
  ''' Height is set, so only that last change lays out the picture.
  ''' </summary>
  Dim bNoResize As Boolean = True

  Private Sub frmPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim sWindowLeft As String, sWindowTop As String, sWindowWidth As String, sWindowHeight As String
    Dim nLastBackslash As Integer

    ' The text after the last backslash is the file name shown in the caption.
    nLastBackslash = sSelectedImage.LastIndexOf("\")

    Me.Text = sSelectedImage.Substring(nLastBackslash + 1) & " (" & nBMWidth.ToString & " x " & nBMHeight.ToString & ")"

    sWindowTop = hshAppSettings.Item("Preview_WindowsTop")
    sWindowLeft = hshAppSettings.Item("Preview_WindowsLeft")
    sWindowWidth = hshAppSettings.Item("Preview_WindowsWidth")
    sWindowHeight = hshAppSettings.Item("Preview_WindowsHeight")

    ' An empty setting gives 0. Convert.ToInt16 throws on text that is not a number in
    ' -32768..32767.
    If sWindowTop = "" Then
      Me.Top = 0
    Else
      Me.Top = Convert.ToInt16(sWindowTop)
    End If

    If sWindowLeft = "" Then
      Me.Left = 0
    Else
      Me.Left = Convert.ToInt16(sWindowLeft)
    End If
    If sWindowWidth = "" Then
      Me.Width = 0
    Else
      Me.Width = Convert.ToInt16(sWindowWidth)
    End If
    bNoResize = False
    If sWindowHeight = "" Then
      Me.Height = 0
    Else
      Me.Height = Convert.ToInt16(sWindowHeight)
    End If

  End Sub

  ''' <summary>
  ''' Saved on close so the next preview opens at the same place and size.
  ''' </summary>
  Private Sub frmPreview_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    hshAppSettings.Item("Preview_WindowsLeft") = Me.Left
    hshAppSettings.Item("Preview_WindowsTop") = Me.Top
    hshAppSettings.Item("Preview_WindowsWidth") = Me.Width
    hshAppSettings.Item("Preview_WindowsHeight") = Me.Height
  End Sub

  ''' <summary>
  ''' Sizes the picture box as a square on the shorter side of the client area and centres it
  ''' along the longer one. Example: a 400 x 300 client area gives a 300 square at Left 50.
  ''' </summary>
  Private Sub frmPreview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    Dim newImageSize As Integer

    If bNoResize Then Exit Sub

    If Me.ClientSize.Width < Me.ClientSize.Height Then
      newImageSize = Me.ClientSize.Width
    Else
      newImageSize = Me.ClientSize.Height
    End If

    picPreview.Width = newImageSize
    picPreview.Height = newImageSize

    ThumbnailInFrame(sSelectedImage, newImageSize, picPreview)
    If Me.ClientSize.Width < Me.ClientSize.Height Then
      picPreview.Top = 0.5 * (Me.ClientSize.Height - picPreview.Height)
      picPreview.Left = 0
    Else
      picPreview.Left = 0.5 * (Me.ClientSize.Width - picPreview.Width)
      picPreview.Top = 0
    End If

  End Sub
End Class
