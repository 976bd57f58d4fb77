Option Strict On
Option Explicit On


Partial Public Class Process_Form
End Class
