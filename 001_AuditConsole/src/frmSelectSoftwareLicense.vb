Imports System.Windows.Forms
Imports System.Drawing
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Lists LicenseMapper rows in a read-only, single-selection grid. In Modify mode OK hands the
''' chosen LicID back to the caller; in Delete mode it deletes the license and reloads the list
''' while the form stays open.
''' </summary>
Public Class frmSelectSoftwareLicense

#Region "Privates"
    Private Const cMyClass As String = "frmSelectSoftwareLicense."

    ''' <summary>
    ''' Must be assigned before the form loads, because Load queries it straight away.
    ''' </summary>
    Public db As DBAccess

    Private m_dtSWLicenses As DataTable
    ''' <summary>
    ''' -1 means no license chosen; DoOK sets it from the selected row and resets it to -1 after a
    ''' delete, so it only holds a license after a Modify-mode OK.
    ''' </summary>
    Private m_LicID As Integer = -1
    ''' <summary>
    ''' Read in Load to caption the OK button and in DoOK to choose between returning and deleting,
    ''' so set it before showing the form.
    ''' </summary>
    Private m_EditMode As eMode = eMode.Modify
    ''' <summary>
    ''' True once any delete has run, telling the caller the stored licenses changed even when the
    ''' dialog is left with Close.
    ''' </summary>
    Private m_ModificationsMade As Boolean = False

#End Region

#Region "Public Properties"
    Enum eMode
        Delete
        Modify
    End Enum

#Region "ModificationsMade - property"
    Public ReadOnly Property ModificationsMade() As Boolean
        Get
            Return m_ModificationsMade
        End Get
    End Property
#End Region

    Public Property EditMode() As eMode
        Get
            Return m_EditMode
        End Get
        Set(ByVal Value As eMode)
            m_EditMode = Value
        End Set
    End Property

#Region "LicID - property"
    Public ReadOnly Property LicID() As Integer
        Get
            Return m_LicID
        End Get
    End Property
#End Region

#End Region

#Region "Form overrides"
    Private Sub frmSelectSoftwareLicense_Load(ByVal sender As Object, ByVal e As EventArgs) _
                                                            Handles MyBase.Load
        Trace.WriteLine("frmSelectSoftwareLicense.frmSelectSoftwareLicense_Load")
        Try
            m_ModificationsMade = False
            ' LicID is fetched for DoOK to read but hidden from the user below; the alias gives
            ' the serial column its visible header.
            Dim strSQL As String = "SELECT Vendor, Name, LicenseSerialNum as [License serial number], LicID FROM LicenseMapper"
            m_dtSWLicenses = New DataTable
            db.FillDataTable(strSQL, m_dtSWLicenses)

            Me.UltraGrid1.DataSource = m_dtSWLicenses
            Me.UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle
            Me.UltraGrid1.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False
            Me.UltraGrid1.DisplayLayout.Override.TipStyleScroll = TipStyle.Hide


            With Me.UltraGrid1.DisplayLayout.Bands(0)
                ' With at most one selectable row, Selected.Rows(0) in DoOK is the user's choice.
                .Override.MaxSelectedRows = 1
                .Override.BorderStyleCell = UIElementBorderStyle.None
                .Override.BorderStyleRow = UIElementBorderStyle.None
            End With

            Me.UltraGrid1.DisplayLayout.Appearance.BackColor = SystemColors.Window

            Me.UltraGrid1.DisplayLayout.Bands(0).Columns("LicID").Hidden = True

            UltraGrid1.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn

            'sets the OK button caption for the edit mode
            If m_EditMode = eMode.Modify Then
                Me.btnOK.Text = "Modify"
            Else
                Me.btnOK.Text = "Delete"
            End If
        Catch ex As Exception
            ' Load failures are only logged; the form still opens, possibly with an empty grid and
            ' an uncaptioned OK button.
            Utils.LogError("frmSelectSoftwareLicense.frmSelectSoftwareLicense_Load", ex, False)
        End Try

    End Sub
#End Region

#Region "Form controls"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmSelectSoftwareLicense.btnCancel_Click")
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' Hiding instead of closing keeps the form alive, so the caller can still read
        ' ModificationsMade.
        Hide()
    End Sub
#End Region

#Region "Grid code"
    Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As CancelableCellEventArgs) _
                                                        Handles UltraGrid1.BeforeCellActivate
        '------------------------------------------------------------------------------------------
        'SUMMARY:       Prevent the user from being able to edit a cell
        '
        'PARAMETERS:    sender - the grid
        '               e.Cell - the cell on which the mouse event occured
        '------------------------------------------------------------------------------------------
        Dim iRow As Integer
        Trace.WriteLine("frmSelectSoftwareLicense.UltraGrid1_BeforeCellActivate")
        Try
            iRow = e.Cell.Row.Index
            ' Cancelling activation keeps cells out of edit mode. Selecting the whole row instead
            ' keeps the grid usable for picking, and the selection change fires AfterSelectChange,
            ' which enables OK.
            UltraGrid1.Selected.Rows.Clear()
            Me.UltraGrid1.Rows(iRow).Selected = True
            ' and cancel the event
            e.Cancel = True
        Catch ex As Exception
            Utils.LogError("frmSelectSoftwareLicense.UltraGrid1_BeforeCellActivate", ex, False)
        End Try
    End Sub

    Private Sub UltraGrid1_AfterSelectChange(ByVal sender As Object, ByVal e As AfterSelectChangeEventArgs) _
                                                            Handles UltraGrid1.AfterSelectChange
        '------------------------------------------------------------------------------------------
        'SUMMARY:       A new row is selected
        '
        'PARAMETERS:    sender - the grid
        '               e - event properties
        '------------------------------------------------------------------------------------------
        Trace.WriteLine("frmSelectSoftwareLicense.UltraGrid1_AfterSelectChange")
        Try
            EnableButtons()
        Catch ex As Exception
            Utils.LogError("frmSelectSoftwareLicense.UltraGrid1_AfterSelectChange", ex, False)
        End Try
    End Sub


    Private Sub EnableButtons()
        '------------------------------------------------------------------------------------------
        'SUMMARY:       Enables/disables the OK button
        '------------------------------------------------------------------------------------------
        Trace.WriteLine("frmSelectSoftwareLicense.EnableButtons")

        If UltraGrid1.Selected.Rows.Count > 0 Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub DoOK()
        '------------------------------------------------------------------------------------------
        'SUMMARY:       Selects or deletes the chosen software license
        '------------------------------------------------------------------------------------------
        Dim iRow As Integer
        Dim myRow As DataRow
        Dim strSQL As String
        Trace.WriteLine("frmSelectSoftwareLicense.DoOK")
        Try
            If UltraGrid1.Selected.Rows.Count > 0 Then
                ' ListIndex is the row's position in the bound DataTable rather than its place on
                ' screen, so after sorting by a header click the clicked license is still the one
                ' read.
                iRow = UltraGrid1.Selected.Rows(0).ListIndex
                myRow = m_dtSWLicenses.Rows(iRow)
                m_LicID = Utils.GetRowInteger(myRow, "LicID", 0, True)

                If m_EditMode = eMode.Delete Then
                    ' Detail rows for the license are removed before its LicenseMapper row, so no
                    ' details are left for a license that no longer exists.
                    db.ExecuteNonQuery("DELETE FROM LicenseMapperDetails WHERE LicID = " & CStr(LicID))
                    db.ExecuteNonQuery("DELETE FROM LicenseMapper WHERE LicID = " & CStr(LicID))
                    m_LicID = -1

                    m_ModificationsMade = True
                    strSQL = "SELECT Vendor, Name, LicenseSerialNum as [License serial number], LicID FROM LicenseMapper"
                    ' The grid is rebound to a freshly queried table so the deleted row
                    ' disappears; the new binding has no selection, so OK is disabled by hand.
                    m_dtSWLicenses = New DataTable
                    db.FillDataTable(strSQL, m_dtSWLicenses)
                    UltraGrid1.DataSource = m_dtSWLicenses
                    btnOK.Enabled = False

                Else
                    ' Modify mode leaves m_LicID set and closes with OK, so the caller can read
                    ' LicID.
                    DialogResult = System.Windows.Forms.DialogResult.OK
                    Hide()
                End If
            End If
        Catch ex As Exception
            Utils.LogError("frmSelectSoftwareLicense.DoOK", ex, False)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DoOK()
    End Sub

#End Region

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine("frmSelectSoftwareLicense.btnHelp_Click")
        Try
            System.Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            Utils.LogError("frmSelectSoftwareLicense.btnHelp_Click", ex, False)
        End Try
    End Sub

    Private Sub UltraGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.DoubleClick
        ' A double-click runs the same path as OK, so in Delete mode it deletes the selected
        ' license straight away.
        DoOK()
    End Sub
End Class
