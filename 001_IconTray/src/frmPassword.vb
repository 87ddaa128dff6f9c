Option Strict Off
Option Explicit On
Imports System

''' <summary>
''' Dialog that captures a password: OK copies the text box into the private field and closes,
''' Cancel sets the field to Nothing and closes, so after the form shuts callers read PASSWORD to
''' learn which button was used.
''' </summary>
Public Class frmPassword

    Dim sPassword As String

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        sPassword = vbNullString
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        sPassword = txtPassword.Text
        Me.Close()
    End Sub


    Public Property PASSWORD() As String
        Get
            Return sPassword
        End Get

        Set(ByVal Value As String)
            sPassword = Value
        End Set
    End Property

    Private Sub frmPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
