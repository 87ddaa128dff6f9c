'  file: modGeneral.vb
'
Option Strict Off
Option Explicit On 

Imports System
Imports System.IO
Imports System.Security.Cryptography
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' Holds application-wide state as public fields and starts the program. It also supplies licensing
''' and display helpers: DES encryption with Base64 text, a machine identifier built from WMI
''' processor data, registration-code entry that writes the licence file, and thumbnail scaling.
''' Main must fill the name, version and licence path before Application.Run so the Register form
''' sees them. Encrypt and Decrypt share one key and IV, so text written by SaveRegInfo can be read
''' back only while those arrays stay unchanged.
''' </summary>
Module modGeneral

    '------------------------------------------
    '
    '  Program Variables
    '
    '------------------------------------------
    'Dim declarations for variables

    Public sAppPath As String = Application.StartupPath
    Public lSSIndex As Integer
    Public DisplayImage As frmDisplayImage
    Public BlankScreen As New frmBlankScreen
    Public sProgramName As String
    Public sVersion As String 
    Public sProductURL As String 
    Public sConfigFile As String   
    Public sWallPapers As String   
    Public sCategories As String   
    Public sRegFile As String 
    Public sInitialRegLine As String    
    Public sMachineID As String 
    Public sEvaluationID As String 
    Public sRegistrationID As String 
    Public sProgName As String
    Public sCustomerName As String
    Public sLicenseNumber As String
    Public sSelectedImage As String 
    Public sFirstRun As String = vbNullString
    Public REGCODE As String 
    Public bRegistered As Boolean 
    Public bCancelflag As Boolean
    Public bSSCancel As Boolean 
    Public dtFirstRunDate As DateTime 
    Public hshAppSettings As New Hashtable
    Public nDaysRemain As Integer 
    Public nThumbWidth As Integer 
    Public nThumbHeight As Integer 
    Public nBMWidth As Integer  
    Public nBMHeight As Integer  

    ''' <summary>
    ''' Application.Run blocks on this thread until the Register form closes; STAThread is required
    ''' for Windows Forms dialogs and clipboard use.
    ''' </summary>
    <STAThread()> Public Sub Main()
        sProgramName = "Icon Tray"
        sVersion = "1.0"
        sProductURL = "https://www.vendor.example/icontray"
        sRegFile = Path.Combine(sAppPath, "IconTray.lic")
        Application.Run(New Register)
    End Sub

    ''' <summary>
    ''' DES needs exactly 8 key bytes and 8 IV bytes; changing either makes previously saved licence
    ''' lines undecryptable.
    ''' </summary>
    Dim KEY_64() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}
    Dim IV_64() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}

    Dim KEY_192() As Byte = _
    {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, _
     &H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, _
     &H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}

    Dim IV_192() As Byte = _
    {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, _
    &H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, _
    &H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}

    ''' <summary>
    ''' Empty or Nothing input returns Nothing, since VB string comparison treats Nothing as "". On
    ''' any error the message is shown and Nothing is returned.
    ''' </summary>
    Function Encrypt(ByVal value As String) As String
        Dim result As String = Nothing
        If value = "" Then Return result
        Dim des As New DESCryptoServiceProvider
        Dim ms As New MemoryStream
        Try
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(KEY_64, IV_64), _
            CryptoStreamMode.Write)
            Dim sw As New StreamWriter(cs)
            sw.Write(value)
            sw.Flush()
            ' Writes the padded final block; without it the last partial block is lost and Decrypt
            ' fails.
            cs.FlushFinalBlock()
            ms.Flush()
            'convert back to a string
            result = Convert.ToBase64String(ms.GetBuffer(), 0, CInt(ms.Length))

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return result
    End Function 'Encrypt

    ''' <summary>
    ''' For each Win32_Processor instance it appends six properties joined by "|". A second
    ''' processor's SystemName is appended directly after the first's Caption with no separator, and
    ''' no instances give Nothing.
    ''' </summary>
    Function sGetMachineID() As String
        'this function generates the unique machine number
        Dim sID As String
        Dim qUT As ManagementObject
        Dim oSearch As ManagementObjectSearcher
        Dim oResults As ManagementObjectCollection

        sID = vbNullString
        oSearch = New ManagementObjectSearcher("Select * from Win32_Processor")
        oResults = oSearch.Get
        For Each qUT In oResults
            sID = sID + qUT("SystemName")
            sID = sID & "|" & qUT("Name").ToString.Trim
            sID = sID & "|" & qUT("DeviceID")
            sID = sID & "|" & qUT("ProcessorID")
            sID = sID & "|" & qUT("Manufacturer")
            sID = sID & "|" & qUT("Caption")
        Next
        Return sID
    End Function

    ''' <summary>
    ''' Reverses Encrypt using the same key and IV. Empty input, or any failure, leaves the result
    ''' as Nothing.
    ''' </summary>
    Function Decrypt(ByVal value As String) As String

        Dim result As String = Nothing

        If value = "" Then Return result

        Dim des As New DESCryptoServiceProvider
        Try
            Dim inputArray() As Byte = Convert.FromBase64String(value)
            Dim ms As New MemoryStream(inputArray)
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(KEY_64, IV_64), _
            CryptoStreamMode.Read)
            Dim sr As New StreamReader(cs)
            result = sr.ReadToEnd()
        Catch ex As Exception
            ' Bad Base64 length returns Nothing silently; every other error is reported. The check
            ' relies on the exact exception message text.
            If (ex.Message = "Invalid length for a Base-64 string.") Or _
                (ex.Message = "Invalid length for a Base-64 char array.") Then
            Else
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
            End If
        End Try
        Return result
    End Function 'Decrypt

    ''' <summary>
    ''' The delimiter is a regular expression, so characters such as "|" must be escaped. Example:
    ''' "a`b`c" split on "`" gives {"a","b","c"}, matching the SaveRegInfo layout.
    ''' </summary>
    Public Function ParseLine(ByVal oneLine As String, ByVal sDelimiter As String) As String()
        Dim myreg As New Regex(sDelimiter)
        Return myreg.Split(oneLine)
    End Function


    Public Sub EnterRegistrationID()
        Dim sTemp As String

        'ask user to input serial number
        sTemp = InputBox("Enter registration code:", "Icon Tray " + modGeneral.sVersion)
        ' InputBox returns an empty string on Cancel, so cancelling leaves the registration state
        ' unchanged.
        If sTemp = vbNullString Or sTemp = "" Then Exit Sub
        ' Exact, case-sensitive match against REGCODE, which must be set before this runs.
        If sTemp = REGCODE Then
            SaveRegFile()
            bRegistered = True
            MessageBox.Show("Thank you for purchasing """ + modGeneral.sProgramName + """", _
            "REGISTERED COPY ACTIVATED", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Invalid Registration Code", _
            "WARNING!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Overwrites sRegFile with two plain-text lines: sFirstRun and the current local time.
    ''' SaveRegInfo writes the same path, so whichever runs last decides the file's contents.
    ''' </summary>
    Public Sub SaveRegFile()
        'saves
        Dim oStreamWriter As StreamWriter
        'open file for writing
        oStreamWriter = File.CreateText(sRegFile)
        oStreamWriter.WriteLine(sFirstRun)
        oStreamWriter.WriteLine(DateTime.Now.ToString)
        oStreamWriter.Flush()
        oStreamWriter.Close()
        oStreamWriter.Dispose()
        oStreamWriter = Nothing
    End Sub

    Public Sub SaveRegInfo()
        'saves the licence line in the six-field layout that GetRegInfo reads back
        Dim oStreamWriter As StreamWriter
        oStreamWriter = File.CreateText(sRegFile)
        ' The date is converted with current-culture formatting, so reading it back on a machine
        ' with another culture may parse differently.
        oStreamWriter.WriteLine(Encrypt(dtFirstRunDate & "`" & sProgName & "`" & sVersion & "`" & _
            sCustomerName & "`" & sLicenseNumber & "`" & sMachineID))
        oStreamWriter.Close()
    End Sub

    ''' <summary>
    ''' Besides filling picDest, the computed size is left in nThumbWidth and nThumbHeight for other
    ''' code.
    ''' </summary>
    Public Sub ThumbnailInFrame(ByVal sImageFile As String, ByVal nSize As Integer, ByVal picDest As PictureBox)
        Try
            Using imgSource As Image = Image.FromFile(sImageFile)
                Dim nRatio As Single = imgSource.Width / imgSource.Height

                'fit the longer side to the frame and keep the aspect ratio
                If nRatio > 1 Then
                    nThumbWidth = nSize
                    nThumbHeight = nSize / nRatio
                Else
                    nThumbHeight = nSize
                    nThumbWidth = nSize * nRatio
                End If

                Dim bmThumb As New Bitmap(nThumbWidth, nThumbHeight)
                Dim g As Graphics = Graphics.FromImage(bmThumb)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(imgSource, 0, 0, nThumbWidth, nThumbHeight)
                g.Dispose()

                ' The bitmap is a separate drawn copy, so it stays valid after Using disposes
                ' imgSource.
                picDest.Image = bmThumb
            End Using
        Catch ex As Exception
            ' A missing or unreadable file lands here and leaves picDest's current image
            ' unchanged.
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Module
