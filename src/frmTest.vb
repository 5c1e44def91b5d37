''' <summary>
''' Declares an empty public class frmTest with no fields or methods.
''' </summary>
Public Class frmTest

End Class
