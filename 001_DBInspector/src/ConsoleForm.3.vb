Partial Public Class ConsoleForm
	Inherits System.Windows.Forms.Form


End Class
