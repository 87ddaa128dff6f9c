''' <summary>
''' A window form with no members beyond those that Form itself gives.
''' </summary>
Public Class frmDisplayImage
    Inherits System.Windows.Forms.Form

End Class
