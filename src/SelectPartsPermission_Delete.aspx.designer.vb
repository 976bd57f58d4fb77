Option Strict On
Option Explicit On


Partial Public Class SelectPartsPermission_Delete
End Class
