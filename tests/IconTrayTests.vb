' IconTray's licence check as a user meets it, and the screens behind it. Every licence file that a
' test writes is one that the check refuses.
Public Class IconTrayTests

    ''' <summary>
    ''' IconTray.exe is looked for beside the test assembly and started under mono by Program.
    ''' </summary>
    Private ReadOnly sExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "IconTray.exe")
    ''' <summary>
    ''' The licence is read beside the executable, and the tests that write one delete it
    ''' afterwards.
    ''' </summary>
    Private ReadOnly sLicence As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "IconTray.lic")

    <Fact>
    Public Sub StartWithoutLicenceFileIsRefused()
        File.Delete(sLicence)
        Using oProgram As New Program(sExe)
            ' AnswerBox fails unless this exact caption appears within 60 seconds, and Ends fails
            ' unless the program then exits.
            oProgram.AnswerBox("UNAUTHORIZED USAGE! (ERROR #3)")
            oProgram.Ends()
        End Using
    End Sub

    <Theory>
    <InlineData(0, "another machine", "UNAUTHORIZED USAGE! (ERROR #2)")>
    <InlineData(31, Nothing, "EXPIRED EVALUATION VERSION!")>
    Public Sub StartWithRefusedLicenceEnds(ByVal nDaysAgo As Integer, ByVal sMachine As String, ByVal sCaption As String)
        ' The fields are date, program, version, customer, licence number and machine ID, joined
        ' by backticks. A date 31 days ago with this machine's ID expects the expired box, and
        ' today's date with a foreign ID expects error #2.
        File.WriteAllText(sLicence, Encrypt(Date.Today.AddDays(-nDaysAgo).ToString("yyyy-MM-dd") & _
            "`Icon Tray`1.0`Alex Sample`0`" & If(sMachine, sGetMachineID())))
        Try
            Using oProgram As New Program(sExe)
                oProgram.AnswerBox(sCaption)
                oProgram.Ends()
            End Using
        Finally
            ' Deleting in Finally keeps a refused licence from reaching later tests when an assert
            ' fails.
            File.Delete(sLicence)
        End Try
    End Sub

    ' The Register form as the start creates it, not shown, so that its Load runs no check.
    Private Function NewRegister() As Register
        sProgramName = "Icon Tray"
        sProductURL = "https://www.vendor.example/icontray"
        ' GetTempFileName creates the file, so deleting it leaves an unused path whose absence the
        ' tests can assert.
        sRegFile = Path.GetTempFileName()
        File.Delete(sRegFile)
        bRegistered = False
        Return New Register
    End Function

    <Theory>
    <InlineData("", "ERROR", "Missing Registration ID")>
    <InlineData("no registration ID", "WARNING", "Invalid registration ID")>
    Public Sub RegisterRefusesWhatIsNoRegistrationID(ByVal sText As String, ByVal sCaption As String, ByVal sMessage As String)
        Dim oForm As Register = NewRegister()
        oForm.txtRID.Text = sText
        ' The flag is set first so that the False asserted afterwards shows that the press cleared
        ' it.
        bCancelflag = True
        Using oDialogs As New Dialogs
            ' Press raises the click directly because the form is never shown.
            Dialogs.Press(oForm.btnRegister)
            Assert.Equal(sCaption, oDialogs.Captions.Last())
            Assert.Equal(sMessage, oDialogs.Texts.Last())
        End Using
        Assert.False(File.Exists(sRegFile))
        Assert.False(bRegistered)
        Assert.False(bCancelflag)
    End Sub

    <Fact>
    Public Sub HowToRegisterNamesWhereToBuy()
        Dim oForm As Register = NewRegister()
        Using oDialogs As New Dialogs
            Dialogs.Press(oForm.btnHowTo)
            Assert.Equal("How To Register Icon Tray", oDialogs.Captions.Single())
            Assert.Contains(sProductURL, oDialogs.Texts.Single())
        End Using
    End Sub

    <Fact>
    Public Sub CancelTellsTheCallerAndCloses()
        Dim oForm As Register = NewRegister()
        bCancelflag = False
        Dialogs.Press(oForm.btnQuit)
        Assert.True(bCancelflag)
        Assert.True(oForm.IsDisposed)
    End Sub

    <Fact>
    Public Sub SavedRegInfoReadsBackInGetRegInfosLayout()
        sRegFile = Path.GetTempFileName()
        ' Day and month differ, so a round trip that swapped them would fail the date comparison.
        dtFirstRunDate = New Date(2026, 3, 4)
        sProgName = "Icon Tray"
        sVersion = "1.0"
        sCustomerName = "Jo Doe"
        sLicenseNumber = "42"
        sMachineID = "another machine"
        SaveRegInfo()
        Dim sFields As String() = ParseLine(Decrypt(File.ReadAllLines(sRegFile)(0)), "`")
        File.Delete(sRegFile)
        Assert.Equal(dtFirstRunDate, CDate(sFields(0)))
        ' Skip(1) drops the date, and the other five fields must come back in this order.
        Assert.Equal({"Icon Tray", "1.0", "Jo Doe", "42", "another machine"}, sFields.Skip(1))
    End Sub

    <Fact>
    Public Sub PreviewShowsTheImageInASquareOfTheShorterSide()
        Dim sDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Using oImage As New Bitmap(400, 200)
            oImage.Save(Path.Combine(sDir, "picture.png"), Imaging.ImageFormat.Png)
        End Using
        ' With the current directory here, the bare name set next names the file just saved.
        Environment.CurrentDirectory = sDir
        sSelectedImage = "picture.png"
        nBMWidth = 400
        nBMHeight = 200
        hshAppSettings("Preview_WindowsTop") = 10
        hshAppSettings("Preview_WindowsLeft") = 20
        hshAppSettings("Preview_WindowsWidth") = 300
        hshAppSettings("Preview_WindowsHeight") = 200

        Dim oForm As New frmPreview
        oForm.Show()
        Application.DoEvents()
        Assert.Equal("picture.png (400 x 200)", oForm.Text)
        Assert.Equal(New Rectangle(20, 10, 300, 200), oForm.Bounds)
        ' The square fits the client area, inside the caption and borders.
        Dim nSide As Integer = oForm.ClientSize.Height
        ' A 300 x 200 window is wider than high, so the side is the client height and the square
        ' is centred across. The image keeps its 2:1 ratio: side wide and half as high.
        Assert.Equal(New Rectangle(CInt((oForm.ClientSize.Width - nSide) / 2), 0, nSide, nSide), oForm.picPreview.Bounds)
        Assert.Equal(New Size(nSide, CInt(nSide / 2)), oForm.picPreview.Image.Size)

        ' At 250 x 400 the window is taller than wide, so the side becomes the client width and
        ' the square is centred down.
        oForm.Size = New Size(250, 400)
        Application.DoEvents()
        nSide = oForm.ClientSize.Width
        Assert.Equal(New Rectangle(0, CInt((oForm.ClientSize.Height - nSide) / 2), nSide, nSide), oForm.picPreview.Bounds)
        Assert.Equal(New Size(nSide, CInt(nSide / 2)), oForm.picPreview.Image.Size)

        oForm.Close()
        ' Closing writes the current bounds back: the position 20, 10 is kept and the size is now
        ' 250 x 400.
        Assert.Equal({20, 10, 250, 400}, {hshAppSettings("Preview_WindowsLeft"), hshAppSettings("Preview_WindowsTop"), _
            hshAppSettings("Preview_WindowsWidth"), hshAppSettings("Preview_WindowsHeight")})
    End Sub

    <Fact>
    Public Sub PasswordIsWhatWasTypedOrNothing()
        Dim oForm As New frmPassword
        oForm.Show()
        oForm.txtPassword.Text = "secret"
        oForm.btnOK.PerformClick()
        Assert.Equal("secret", oForm.PASSWORD)

        oForm = New frmPassword
        oForm.Show()
        oForm.txtPassword.Text = "secret"
        oForm.btnCancel.PerformClick()
        ' Cancel gives Nothing even though text was typed.
        Assert.Null(oForm.PASSWORD)
    End Sub

    <Theory>
    <InlineData("A CODE", "WARNING!")>
    <InlineData("", Nothing)>
    Public Sub EnteredCodeIsRefusedWhileNoneIsSet(ByVal sReply As String, ByVal sCaption As String)
        sRegFile = Path.GetTempFileName()
        File.Delete(sRegFile)
        bRegistered = False
        Using oDialogs As New Dialogs With {.Reply = sReply}
            EnterRegistrationID()
            ' Dialogs also records the input box itself, so Skip(1) keeps only what followed. A
            ' typed code gives one WARNING! box, while an empty one gives none, so the result is
            ' Nothing; two boxes would throw.
            Assert.Equal(sCaption, oDialogs.Captions.Skip(1).SingleOrDefault())
        End Using
        Assert.False(File.Exists(sRegFile))
        Assert.False(bRegistered)
    End Sub

End Class
