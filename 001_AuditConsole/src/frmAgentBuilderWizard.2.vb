Imports System.Data.OleDb
Imports System.ServiceProcess
Imports System.Data.SqlClient
Imports CommonRoutines.ActiveDirectoryRoutines
Imports CommonRoutines.Reporting
Imports System.DirectoryServices
Imports System.Security.Principal

Partial Public Class frmAgentBuilderWizard
    Inherits System.Windows.Forms.Form

End Class
