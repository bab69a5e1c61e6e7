''' <summary>
''' Declares the public class frmIPU, which has no members here.
''' </summary>
Public Class frmIPU

End Class
