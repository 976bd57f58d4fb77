Option Strict On
Option Explicit On


Partial Public Class Export_Kanri
End Class
