' Holds a TextBox with integer bounds and a use flag, with no behaviour of its own.
Imports System.Windows.Forms

Public Class cValidate
    Public min As Integer
    Public max As Integer
    Public txtb As TextBox
    Public use As Boolean
End Class
