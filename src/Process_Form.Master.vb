''' <summary>
''' Master page code-behind that adds nothing to System.Web.UI.MasterPage.
''' </summary>
Public Class Process_Form
	Inherits System.Web.UI.MasterPage

End Class
