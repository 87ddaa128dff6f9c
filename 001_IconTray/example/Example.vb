' Opens IconTray's screens as its main window did; that window is not part of this version.
' Usage: Example.exe <image file>
Module Example

    Sub Main(ByVal args As String())
        Dim oPassword As New frmPassword
        oPassword.ShowDialog()
        Console.WriteLine("PASSWORD: " & If(oPassword.PASSWORD, "Nothing"))

        EnterRegistrationID()

        sSelectedImage = args(0)
        Using oImage As Image = Image.FromFile(sSelectedImage)
            nBMWidth = oImage.Width
            nBMHeight = oImage.Height
        End Using
        hshAppSettings("Preview_WindowsTop") = 100
        hshAppSettings("Preview_WindowsLeft") = 100
        hshAppSettings("Preview_WindowsWidth") = 480
        hshAppSettings("Preview_WindowsHeight") = 360
        Application.Run(New frmPreview)
    End Sub

End Module
