Option Strict On
Option Explicit On


Partial Public Class Export_Calling
End Class
