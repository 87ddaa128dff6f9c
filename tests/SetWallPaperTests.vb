' SetWallPaper run as its users run it: SetWallPaper.exe "<image>~<fit mode>~<interpolation mode>".
Public Class SetWallPaperTests

    Private ReadOnly sExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SetWallPaper.exe")
    Private ReadOnly sWallPaper As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wallpaper.bmp")

    ' Sizes in quarters of the screen's width and height: a large image is twice as wide as the
    ' screen, a small one a quarter as wide and half as high.
    <Theory>
    <InlineData(0, 8, 4, 8, 4)>
    <InlineData(1, 8, 4, 4, 2)>
    <InlineData(1, 1, 2, 1, 2)>
    <InlineData(2, 1, 2, 2, 4)>
    Public Sub WallPaperHasTheSizeOfItsFitMode(ByVal nMode As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, _
                                               ByVal nExpectedWidth As Integer, ByVal nExpectedHeight As Integer)
        Dim oQuarter As New Size(Screen.PrimaryScreen.Bounds.Width \ 4, Screen.PrimaryScreen.Bounds.Height \ 4)
        Dim sImage As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".jpg")
        Using oImage As New Bitmap(nWidth * oQuarter.Width, nHeight * oQuarter.Height)
            oImage.Save(sImage, Imaging.ImageFormat.Jpeg)
        End Using
        File.Delete(sWallPaper)

        Dim sPrinted As String
        Using oProgram As New Program(sExe, """" & sImage & "~" & nMode & "~7""")
            sPrinted = oProgram.Ends()
        End Using
        File.Delete(sImage)
        Using oWallPaper As New Bitmap(sWallPaper)
            Assert.Equal(New Size(nExpectedWidth * oQuarter.Width, nExpectedHeight * oQuarter.Height), oWallPaper.Size)
        End Using
        Assert.Contains("SystemParametersInfo action=20 file=" & sWallPaper & " flags=3", sPrinted)
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("""/nowhere/picture.jpg~2~7""")>
    <InlineData("""/nowhere/picture.jpg""")>
    <InlineData("""{0}~2~7""")>
    Public Sub BadStartShowsErrorAndSetsNoWallPaper(ByVal sArgs As String)
        File.Delete(sWallPaper)
        ' {0} is Tests.dll, a file that is no image.
        Using oProgram As New Program(sExe, String.Format(sArgs, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Tests.dll")))
            oProgram.AnswerBox("ERROR")
            Assert.DoesNotContain("SystemParametersInfo", oProgram.Ends())
        End Using
        Assert.False(File.Exists(sWallPaper))
    End Sub

End Class
