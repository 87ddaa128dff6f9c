''' <summary>
''' A window form that adds nothing to what Form itself provides.
''' </summary>
Public Class frmBlankScreen
    Inherits System.Windows.Forms.Form

End Class
