Imports SydaRa
Imports SydaRa.Core

Partial Public Class ConsoleForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
