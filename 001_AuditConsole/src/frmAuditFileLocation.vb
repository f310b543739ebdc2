Option Strict On
Option Explicit On

#Region " Imports "

Imports CommonRoutines
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms.Form

#End Region

''' <summary>
''' Keeps the list of folders where audit files are found, stored in UserSettings.InvLocations
''' as one semicolon-delimited string. On Load, LoadInvList splits that string into lstPaths.
''' Add, Remove and Remove all then change only the listbox, and nothing is written back until
''' OK calls SaveInvList to join the entries again. Cancel leaves the setting untouched. After
''' each change to the list or its selection, EnableAddRemoveAll decides which buttons can be
''' used.
''' </summary>
Public Class frmAuditFileLocation

    ''' <summary>
    ''' Prefix passed to LogError and Trace so each entry names the class and method, for
    ''' example "frmAuditFileLocation.btnOK_Click".
    ''' </summary>
    Private Const cMyClass As String = "frmAuditFileLocation."

#Region " Members "

#End Region

#Region " Form initialization "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region " Button Events "

    ''' <summary>
    ''' Cancel any changes made and close the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Cancel (do not save) any changes and close the form
    ''' </remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object _
        , ByVal e As System.EventArgs) Handles btnCancel.Click

        ' The form is hidden, not disposed, so the caller still owns it and reads DialogResult
        ' after ShowDialog returns; UserSettings is not written on this path.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Save any changes made and close the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Save any changes and close the form
    ''' </remarks>
    Private Sub btnOK_Click(ByVal sender As System.Object _
        , ByVal e As System.EventArgs) Handles btnOK.Click

        ' The setting is written before DialogResult is set, so a caller that sees OK can read
        ' UserSettings.InvLocations straight away.
        Try
            SaveInvList()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        Catch ex As Exception
            LogError(cMyClass & "btnOK_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Get the current path values
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Paths are stored in the user settings in a string with a delimiter between values.
    ''' The string is converted to entries to a listbox
    ''' </remarks>
    Private Sub frmAuditFileLocation_Load(ByVal sender As System.Object _
        , ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' The designer starts Remove and Remove all disabled, so their state has to be
            ' worked out again once the list is filled.
            LoadInvList()
            EnableAddRemoveAll()
        Catch ex As Exception
            LogError(cMyClass & "frmAuditFileLocation_Load", ex, False)
        End Try
    End Sub

    Private Sub LoadInvList()
        Dim strPath As String
        Dim strPaths() As String
        Try
            ' Cleared first so that loading never adds to entries already in the listbox.
            lstPaths.Items.Clear()
            strPaths = UserSettings.InvLocations.Split(New [Char]() {";"c})
            For Each strPath In strPaths
                ' Empty pieces come from the trailing delimiter SaveInvList always writes, or
                ' from an empty setting; for example "C:\Inv;D:\Audit;" splits into "C:\Inv",
                ' "D:\Audit" and "", and two entries are loaded.
                If strPath.Length > 0 Then
                    lstPaths.Items.Add(strPath)
                End If
            Next
        Catch ex As Exception
            LogError(cMyClass & "LoadInvList", ex, False)
        End Try
    End Sub

    Private Sub SaveInvList()
        Dim strTemp As String
        Dim strInvList As String
        Try
            ' Starting from an empty string means an empty list is saved as "", which
            ' LoadInvList reads back as no entries.
            strInvList = ""
            For Each strTemp In lstPaths.Items
                If strTemp.Length > 0 Then
                    ' Each entry is followed by the delimiter, so the folders "C:\Inv" and
                    ' "D:\Audit" give "C:\Inv;D:\Audit;".
                    strInvList = strInvList & strTemp & ";"
                End If
            Next
            ' Only this assignment changes the stored setting; if building the string throws,
            ' the error is logged and the old value stays.
            UserSettings.InvLocations = strInvList
        Catch ex As Exception
            LogError(cMyClass & "SaveInvList", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Display browse for folder dialog for the user to select the path
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' The selected folder is added to the listbox if the folder is not already in the listbox
    ''' </remarks>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim dlg As FolderBrowserDialog
        Dim bolFound As Boolean
        Dim strTemp As String
        Dim result As DialogResult
        Try
            dlg = New FolderBrowserDialog
            bolFound = False

            ' Rooting the browser at the desktop lets the user reach every drive and network
            ' location the shell shows.
            dlg.RootFolder = Environment.SpecialFolder.Desktop
            dlg.Description = "Select location of INV files"
            result = dlg.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                For Each strTemp In lstPaths.Items
                    ' The comparison ignores case and surrounding spaces, so "C:\INV " matches
                    ' "c:\inv" and is not added twice; a new path is added exactly as the
                    ' dialog returned it.
                    If strTemp.Trim.ToLower = dlg.SelectedPath.Trim.ToLower Then
                        bolFound = True
                        Exit For
                    End If
                Next
                If Not bolFound Then
                    lstPaths.Items.Add(dlg.SelectedPath)
                End If
            End If
            ' This also runs when the browse dialog is cancelled; after an add it enables
            ' Remove all.
            EnableAddRemoveAll()
        Catch ex As Exception
            LogError(cMyClass & "btnAdd_Click", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Remove the selected path from the list
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' The selected path is removed from the listbox
    ''' </remarks>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            ' SelectedIndex is -1 when nothing is selected; Items.Remove deletes the first
            ' entry equal to the selected string.
            If lstPaths.SelectedIndex >= 0 Then
                lstPaths.Items.Remove(lstPaths.SelectedItem)
            End If
            EnableAddRemoveAll()
        Catch ex As Exception
            LogError(cMyClass & "btnRemove_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Clear the list of paths
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' All paths are removed from the list
    ''' </remarks>
    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Try
            ' Only the listbox is emptied; the setting becomes "" only if the user then
            ' presses OK.
            lstPaths.Items.Clear()
            EnableAddRemoveAll()
        Catch ex As Exception
            LogError(cMyClass & "btnRemoveAll_Click", ex, False)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    Private Sub frmAuditFileLocation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F1 reaches the form even while the listbox or a button has focus, because the
        ' designer sets KeyPreview.
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError(cMyClass & "frmAuditFileLocation_KeyDown", ex, False)
            End Try
        End If
    End Sub

#End Region

#Region " Misc routines "

    Private Sub EnableAddRemoveAll()
        Try
            ' Remove all needs at least one entry and Remove needs a selection.
            If lstPaths.Items.Count > 0 Then
                btnRemoveAll.Enabled = True
            Else
                btnRemoveAll.Enabled = False
            End If
            If lstPaths.SelectedItems.Count > 0 Then
                btnRemove.Enabled = True
            Else
                btnRemove.Enabled = False
            End If

        Catch ex As Exception
            LogError(cMyClass & "EnableAddRemoveAll", ex, False)
        End Try
    End Sub

    Private Sub lstPaths_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPaths.SelectedIndexChanged
        Try
            ' Selecting or clearing a selection changes whether Remove can be used.
            EnableAddRemoveAll()
        Catch ex As Exception
            LogError(cMyClass & "lstPaths_SelectedIndexChanged", ex, False)
        End Try
    End Sub

#End Region

End Class
