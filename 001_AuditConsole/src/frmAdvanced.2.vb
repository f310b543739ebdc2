Option Strict Off
Option Explicit On

Partial Public Class frmAdvanced
	Inherits System.Windows.Forms.Form
End Class
