' Runs as a hidden, one-shot command-line tool that sets the desktop wallpaper. On load,
' Form1_Load reads an image path, a fit mode and an interpolation mode from the first argument. It
' prepares a bitmap sized for the primary screen, writes it as wallpaper.bmp in the startup
' folder, and asks Windows to use that file as the wallpaper. ThumbnailInFrame scales the image in
' picOriginal into picWallPaper, using the form-level interpolation field, so that field must be
' set before it is called. The form closes itself once the work or an error message is done.
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions


Public Class Form1


    Dim nBMWidth, nBMHeight As Integer
    ''' <summary>
    ''' Hold the scaled size last computed by ThumbnailInFrame.
    ''' </summary>
    Dim nThumbWidth, nThumbHeight As Integer
    ''' <summary>
    ''' Set from the argument in Form1_Load and read by ThumbnailInFrame when drawing.
    ''' </summary>
    Dim nInterpolationMode As Integer
    Dim sImageFile As String
    Dim nFitMode As Byte


    ''' <summary>
    ''' SystemParametersInfo action that sets the wallpaper from the file path passed as lpvParam.
    ''' </summary>
    Private Const SPI_SETDESKWALLPAPER As Integer = 20
    Private Const SPIF_UPDATEINIFILE As Integer = &H1 'change will be stored in the user profile
    Private Const SPIF_SENDWININICHANGE As Integer = &H2 'ini repaints

    Private Declare Auto Function SystemParametersInfo Lib "user32.dll" (ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As String, ByVal fuWinIni As Integer) As Integer


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is never meant to be seen; it only hosts the load handler.
        Me.Visible = False

        Dim sPath As String = Application.StartupPath
        ' Adding the separator when it is missing makes the later concatenation with
        ' "wallpaper.bmp" land inside the startup folder.
        If Not sPath.EndsWith(IO.Path.DirectorySeparatorChar.ToString) Then sPath = sPath & IO.Path.DirectorySeparatorChar

        Dim argsArray As String() = System.Environment.GetCommandLineArgs
        ' Element 0 is the program's own path, so an upper bound above 0 means at least one real
        ' argument was given.
        If argsArray.GetUpperBound(0) > 0 Then
            ' The first argument holds all settings in one token split on "~": image path, fit
            ' mode, interpolation mode, e.g. "C:\a.jpg~2~7". Fewer than three parts, or a part that
            ' is no number, throws, and the Catch below reports it.
            Try
                Dim settingsArray As String() = ParseLine(argsArray(1))
                sImageFile = settingsArray(0)
                nFitMode = Convert.ToByte(settingsArray(1))
                nInterpolationMode = Convert.ToInt16(settingsArray(2))
                Me.Cursor = Cursors.WaitCursor
                picWallPaper.Width = Screen.PrimaryScreen.Bounds.Width
                picWallPaper.Height = Screen.PrimaryScreen.Bounds.Height
                Dim sFileName As String = sPath & "wallpaper.bmp"

                If IO.File.Exists(sImageFile) Then
                    picOriginal.Image = Image.FromFile(sImageFile)
                    ' Mode 0 saves the image unscaled. Mode 1 scales only when the image is wider
                    ' or taller than the screen. Mode 2 always scales to fit, enlarging small
                    ' images as well; any other value raises the error caught below.
                    Select Case nFitMode
                        Case 0
                            picOriginal.Image.Save(sFileName, Imaging.ImageFormat.Bmp)
                        Case 1
                            If picOriginal.Image.Width > Screen.PrimaryScreen.Bounds.Width Then
                                If picOriginal.Image.Width > Screen.PrimaryScreen.Bounds.Width Then
                                    ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Height, picOriginal, picWallPaper)
                                Else
                                    ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Width, picOriginal, picWallPaper)
                                End If
                                picWallPaper.Image.Save(sFileName, Imaging.ImageFormat.Bmp)
                            ElseIf picOriginal.Image.Height > Screen.PrimaryScreen.Bounds.Height Then
                                ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Height, picOriginal, picWallPaper)
                                picWallPaper.Image.Save(sFileName, Imaging.ImageFormat.Bmp)
                            Else
                                picOriginal.Image.Save(sFileName, Imaging.ImageFormat.Bmp)
                            End If
                        Case 2
                            If picOriginal.Image.Width > Screen.PrimaryScreen.Bounds.Width Or picOriginal.Image.Height > Screen.PrimaryScreen.Bounds.Height Then
                                If picOriginal.Image.Width > Screen.PrimaryScreen.Bounds.Width Then
                                    ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Height, picOriginal, picWallPaper)
                                Else
                                    ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Width, picOriginal, picWallPaper)
                                End If
                            Else
                                If picOriginal.Image.Width > picOriginal.Image.Height Then ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Height, picOriginal, picWallPaper) Else ThumbnailInFrame(nFitMode, Screen.PrimaryScreen.Bounds.Width, picOriginal, picWallPaper)
                            End If
                            picWallPaper.Image.Save(sFileName, Imaging.ImageFormat.Bmp)
                        Case Else
                            Throw New ArgumentOutOfRangeException("RESIZEMODE")
                    End Select
                    ' The bitmap must already be on disk before this call. The flags store the
                    ' change in the user profile and broadcast it so the desktop repaints. Each
                    ' run overwrites the same wallpaper.bmp.
                    SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, sFileName, SPIF_UPDATEINIFILE Or SPIF_SENDWININICHANGE)
                Else
                    MessageBox.Show("""" & sImageFile & """" & " not found!", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
            Finally
                ' Runs on success and on error alike, so the wait cursor never stays set.
                Me.Cursor = Cursors.Default
            End Try
        Else
            MessageBox.Show("Missing arguments [RESIZEMODE WIDTH HEIGHT INTERPOLATIONMODE]", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Me.Close()

    End Sub

    Sub ThumbnailInFrame(ByVal nMode As Byte, ByVal nFrameSize As Integer, ByVal picSource As PictureBox, ByVal picDest As PictureBox)

        Try
            ' Width over height, e.g. 4000x2000 gives 2.0.
            Dim nRatio As Single = picSource.Image.Width / picSource.Image.Height

            'Calculate new dimensions
            nThumbHeight = Screen.PrimaryScreen.Bounds.Height
            ' The height is fitted first and falls back to fitting the width if the result is too
            ' wide. With a 1920x1080 screen and ratio 2.0, the width becomes 2160, which exceeds
            ' 1920, so the width is set to 1920 and the height to 960. Assigning the Single
            ' product to an Integer rounds it.
            nThumbWidth = nThumbHeight * nRatio


            If nThumbWidth > Screen.PrimaryScreen.Bounds.Width Then
                nThumbWidth = Screen.PrimaryScreen.Bounds.Width
                nThumbHeight = nThumbWidth / nRatio
            End If

            Dim bmThumb As New Bitmap(nThumbWidth, nThumbHeight)
            Dim g As Graphics = Graphics.FromImage(bmThumb)

            'Set the graphics interpolation mode
            g.InterpolationMode = nInterpolationMode

            ' Drawing the whole source into the target rectangle stretches it to the computed size
            ' while keeping its aspect ratio.
            g.DrawImage(picSource.Image, 0, 0, nThumbWidth, nThumbHeight)

            ' Form1_Load saves this bitmap from picDest after the call returns.
            picDest.Image = bmThumb

            g.Dispose()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR #2", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Shared Function ParseLine(ByVal oneLine As String) As String()
        ' "~" has no special meaning in a regular expression, so the string is split at every
        ' tilde, and adjacent tildes yield empty parts.
        Return Regex.Split(oneLine, "~")
    End Function 'ParseLine

End Class
