Imports System.Windows.Forms

''' <summary>
''' Export options dialog; its btnOK and btnCancel are inherited from FormOption.
''' </summary>
Public Class FormViewOption
    Inherits FormOption

End Class
