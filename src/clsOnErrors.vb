' Declares the class clsOnErrors, which currently holds no members or behavior.
Imports System.Web

Public Class clsOnErrors
End Class
