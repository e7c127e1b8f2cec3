''' <summary>
''' Declares the frmPointBox form, which has no members in this file.
''' </summary>
Public Class frmPointBox

End Class
