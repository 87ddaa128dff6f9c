' The programs and their boxes share one display, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts a program of this solution under Mono as its users do, on this display, and answers its
' boxes from outside, as a user would, with xdotool.
Friend Class Program
    Implements IDisposable

    Private ReadOnly oProcess As Process

    Public Sub New(ByVal sExe As String, Optional ByVal sArgs As String = "")
        Dim oStart As New ProcessStartInfo("mono", """" & sExe & """ " & sArgs)
        oStart.UseShellExecute = False
        oStart.RedirectStandardOutput = True
        oProcess = Process.Start(oStart)
    End Sub

    ' Waits for the box captioned sCaption and presses Return in it until it is gone.
    Public Sub AnswerBox(ByVal sCaption As String)
        Dim sSearch As String = "search --name ""^" & Regex.Escape(sCaption) & "$"""
        Dim dtUntil As Date = Date.Now.AddSeconds(60)
        Dim sWindow As String = ""
        Do While sWindow = "" And Date.Now < dtUntil
            Threading.Thread.Sleep(250)
            sWindow = Xdotool(sSearch).Split(CChar(vbLf))(0)
        Loop
        Assert.True(sWindow <> "", "no box captioned " & sCaption)
        Do While Xdotool(sSearch) <> "" And Date.Now < dtUntil
            Xdotool("key --window " & sWindow & " Return")
            Threading.Thread.Sleep(250)
        Loop
    End Sub

    ' Waits for the program to end and gives what it printed.
    Public Function Ends() As String
        Assert.True(oProcess.WaitForExit(60000), "the program is still running")
        Return oProcess.StandardOutput.ReadToEnd()
    End Function

    Private Shared Function Xdotool(ByVal sArgs As String) As String
        Dim oStart As New ProcessStartInfo("xdotool", sArgs)
        oStart.UseShellExecute = False
        oStart.RedirectStandardOutput = True
        oStart.RedirectStandardError = True
        Using oTool As Process = Process.Start(oStart)
            Dim sOut As String = oTool.StandardOutput.ReadToEnd()
            oTool.WaitForExit()
            Return sOut.Trim()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not oProcess.HasExited Then oProcess.Kill()
        oProcess.Dispose()
    End Sub
End Class

' Answers the dialogs that the code under test shows in this process while it lives: a message
' box's caption and text are recorded and it is closed; an input box gets Reply typed in and its
' OK pressed.
Friend Class Dialogs
    Implements IDisposable

    Public ReadOnly Captions As New List(Of String)
    Public ReadOnly Texts As New List(Of String)
    Public Reply As String = ""
    Private ReadOnly oAnswered As New HashSet(Of Form)
    Private WithEvents oTimer As New Timer With {.Interval = 100, .Enabled = True}

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles oTimer.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not oForm.Modal OrElse Not oAnswered.Add(oForm) Then Continue For
            Captions.Add(oForm.Text)
            Dim oText As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If oText Is Nothing Then
                oForm.Controls.OfType(Of TextBox)().Single().Text = Reply
                oForm.AcceptButton.PerformClick()
            Else
                Texts.Add(CStr(oText.GetValue(oForm)))
                oForm.Close()
            End If
        Next
    End Sub

    ' A click delivered as a press delivers it, also to a button on a form not shown.
    Public Shared Sub Press(ByVal oButton As Button)
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oButton, {EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oTimer.Dispose()
    End Sub
End Class
