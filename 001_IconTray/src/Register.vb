''' <summary>
''' Checks whether the program is registered or still within its evaluation period, and lets the
''' user enter a registration ID. On load, GetRegInfo reads the first line of the registration file,
''' decrypts it and splits it on backquotes into six shared fields: first-run date, program name,
''' version, customer name, license number and machine ID. It ends the program if the file is
''' missing, the machine ID differs from the current machine's, or the evaluation has run out;
''' otherwise it sets bRegistered or nDaysRemain, and the load handler shows or hides the
''' registration controls from those values. Register decrypts the typed ID into the same shared
''' fields, calls SaveRegInfo and closes with bCancelflag False, while Quit closes with it True.
''' </summary>
Public Class Register

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  ''' <summary>
  ''' GetRegInfo must run first because bRegistered, nDaysRemain and sInitialRegLine used below come
  ''' from it, and its End statements stop the program before the form is shown.
  ''' </summary>
  Private Sub frmRegister_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    GetRegInfo()

    With ToolTip
      .SetToolTip(txtRID, " Enter your registration number here ")
      .SetToolTip(btnHowTo, " Instructions on how to register ")
      .SetToolTip(btnRegister, " Click to register ")
      .SetToolTip(btnQuit, " Quit ")
    End With

    ' Registered users see their stored line in txtRID. Unregistered users see the still-encrypted
    ' line in txtEvaluationID, which is the Evaluation ID the How To text asks them to send.
    If bRegistered Then
      btnHowTo.Visible = False
      btnRegister.Visible = False
      Me.Text = sProgramName & " Has Been Registered"
      txtRID.Text = sInitialRegLine
    Else
      btnHowTo.Visible = True
      btnRegister.Visible = True
      Me.Text = "Evaluation days remain: " & nDaysRemain.ToString
      txtEvaluationID.Text = sInitialRegLine
    End If
  End Sub

  Public Sub GetRegInfo()
    Dim sMID As String
    Dim sReg As String
    Dim oReader As System.IO.StreamReader
    Dim sRegValue As String()
    Dim sProgName As String
    Dim sProgVersion As String

    If System.IO.File.Exists(sRegFile) Then
      oReader = System.IO.File.OpenText(sRegFile)
      ' Only the first line of the file is used, and it is kept encrypted in sInitialRegLine for
      ' display.
      sInitialRegLine = oReader.ReadLine

      sReg = Decrypt(sInitialRegLine)
      sRegValue = ParseLine(sReg, "`")

      oReader.Close()
      oReader = Nothing

      ' The decrypted line must hold at least six backquote-separated fields in this order, or the
      ' indexing throws; CDate parses the first field by the current culture's date rules.
      dtFirstRunDate = CDate(sRegValue(0))
      sProgName = sRegValue(1)
      sProgVersion = sRegValue(2)
      sCustomerName = sRegValue(3)
      sLicenseNumber = sRegValue(4)
      sMachineID = sRegValue(5)

      'Retrieve the REAL customer machine id
      sMID = sGetMachineID()
      If sMID <> sMachineID Then
        MessageBox.Show( _
            sProgramName & " is not licensed to run on this computer!", _
            "UNAUTHORIZED USAGE! (ERROR #2)", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End
      End If

      ' Counts as registered only when the customer name differs from one fixed value and both the
      ' stored program name and version match the running program's; anything else is treated as
      ' an evaluation.
      If sCustomerName <> "Alex Sample" And sProgramName = sProgName And sVersion = sProgVersion Then
        bRegistered = True
      Else
        ' Example: a first run 10 days ago gives 30 - 10 = 20 days left; on day 30 the result is 0
        ' and the program still runs, and on day 31 it is -1 and the program ends.
        nDaysRemain = (30 - DateDiff(DateInterval.Day, dtFirstRunDate, System.DateTime.Today))
        If nDaysRemain < 0 Then
          MessageBox.Show( _
                   "Evaluation period has expired." & "  Please register " & sProgramName & ".", _
                    "EXPIRED EVALUATION VERSION!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          End
        Else
          MessageBox.Show(nDaysRemain.ToString & " days remained.", sProgramName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

      End If
    Else
      MessageBox.Show( _
                      "Please contact help@vendor.example for further assistance!", _
                      "UNAUTHORIZED USAGE! (ERROR #3)", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End
    End If

  End Sub

  Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
    bCancelflag = True
    Me.Close()
  End Sub

  Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
    ' The form closes with bCancelflag False whether or not the entered ID decrypted.
    DecryptRegInfo()
    bCancelflag = False

    Me.Close()
  End Sub

  Private Sub DecryptRegInfo()

    Dim TextAfterDecryption As String
    Dim ParseValue As String()

    If txtRID.Text = "" Then
      MessageBox.Show("Missing Registration ID", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    Else
      TextAfterDecryption = Decrypt(txtRID.Text)

      ' Only a Nothing result is rejected here; decrypted text with fewer than six fields or an
      ' unparsable date throws below.
      If TextAfterDecryption Is Nothing Then
        MessageBox.Show("Invalid registration ID", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Else
        ParseValue = ParseLine(TextAfterDecryption, "`")

        dtFirstRunDate = CDate(ParseValue(0))
        sProgName = ParseValue(1)
        sVersion = ParseValue(2)
        sCustomerName = ParseValue(3)
        sLicenseNumber = ParseValue(4)
        sMachineID = ParseValue(5)

        ' The shared fields are all filled before SaveRegInfo is called, and bRegistered is set
        ' only after it returns.
        SaveRegInfo()
        bRegistered = True

        MessageBox.Show("Thank you for registering " & sProgramName, _
                        "REGISTRATION SUCCESSFUL", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

    End If


  End Sub

  Private Sub btnHowTo_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHowTo.Click
    Dim sMSG As String

    sMSG = "The registered version can be purchased from:" & vbCrLf & sProductURL & vbCrLf & vbCrLf & _
           "You will be sent a Registration ID to permanently" & vbCrLf & _
           "activate your software and remove the nag screen." & vbCrLf & vbCrLf & _
           "You MUST include the Evaluation ID, your name, " & vbCrLf & _
           "mailing address, and e-mail address." & vbCrLf & vbCrLf & _
           "The best way to send the evaluation ID is to copy " & vbCrLf & _
           "and paste it directly into your e-mail.  If you prefer" & vbCrLf & _
           "to order by mail, then copy and paste the evaluation" & vbCrLf & _
           "ID into NotePad, print, and mail it along with the" & vbCrLf & _
           "registration form. "
    MessageBox.Show(sMSG, "How To Register " & sProgramName, MessageBoxButtons.OK, MessageBoxIcon.Information)
  End Sub
End Class
