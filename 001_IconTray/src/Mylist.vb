'  file:	\IconTray\Mylist.vb
'
Option Strict On
Option Explicit On 

Imports System
Imports System.Windows
Public Class Mylist
    'define mylist class
    Private sName As String
    Private iID As Integer

    'add Sub New () and Sub New (String, Integer) to define short cut way to  create arrays
    Public Sub New()
        sName = ""
        iID = 0
    End Sub

    Public Sub New(ByVal Name As String, ByVal ID As Integer)
        sName = Name
        iID = ID
    End Sub

    Public Property Name() As String
        Get
            Return sName
        End Get

        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property

    Public Property ItemData() As Integer
        Get
            Return iID
        End Get
        Set(ByVal Value As Integer)
            iID = Value
        End Set
    End Property

    'to support listbox items
    Public Overrides Function ToString() As String
        Return sName
    End Function

End Class
