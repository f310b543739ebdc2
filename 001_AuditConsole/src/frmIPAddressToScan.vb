''' <summary>
''' Edits a working copy of the caller's range table and writes it back only on OK. The caller must
''' set dtNetworkScanList before the form loads, because Load copies it and binds the grid to the
''' copy. Add builds a row from the eight octet editors, and Remove deletes the row selected in the
''' grid, so neither touches the caller's table. OK clears the caller's table and refills it from
''' the copy's first two columns. Cancel leaves the caller's table as it was, and both buttons hide
''' the form rather than close it.
''' </summary>
Public Class frmIPAddressToScan
    Private Const cMyClass As String = "frmIPAddressToScan."

    ''' <summary>
    ''' Working copy bound to the grid, so Add and Remove can be thrown away by Cancel.
    ''' </summary>
    Private m_dtNetworkScanList As DataTable 'only used on this form
    ''' <summary>
    ''' Read once in Load and overwritten row by row in btnOK_Click, so the caller keeps the same
    ''' table object.
    ''' </summary>
    Public dtNetworkScanList As DataTable 'is used for passinf data to and from the parent form.
    Private m_MainGridColor As New Color
    Private m_AltGridColor As New Color

    ''' <summary>
    ''' Applies the colour to the grid at once and also stores it, because Load applies the stored
    ''' value again.
    ''' </summary>
    Public WriteOnly Property MainGridColor() As Color
        Set(ByVal Value As Color)
            m_MainGridColor = Value
            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
        End Set
    End Property
    Public WriteOnly Property AltGridColor() As Color
        Set(ByVal Value As Color)
            m_AltGridColor = Value
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
        End Set
    End Property

    Private Sub frmIPAddressToScan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' If dtNetworkScanList is Nothing, this throws, the error is logged, and the grid
            ' stays unbound.
            m_dtNetworkScanList = dtNetworkScanList.Copy
            UltraGrid1.DataSource = m_dtNetworkScanList

            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor

            UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
            UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
            UltraGrid1.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
            UltraGrid1.DisplayLayout.Bands(0).ColHeadersVisible = False

            ' With at most one selected row, btnRemove_Click only needs Selected.Rows(0).
            UltraGrid1.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1
        Catch ex As Exception
            Utils.LogError("frmIPAddressToScan.frmIPAddressToScan_Load", ex, False)
        End Try
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Trace.WriteLine("frmIPAddressToScan.btnAdd_Click")
        Try
            Dim dr As DataRow
            dr = m_dtNetworkScanList.NewRow
            ' The row needs columns named StartAddr and EndAddr, and the code does not check that
            ' the start address is at or below the end address.
            dr("StartAddr") = Utils.BytesToIPAddress(GetStartAddr)
            dr("EndAddr") = Utils.BytesToIPAddress(GetEndAddr)
            m_dtNetworkScanList.Rows.Add(dr)
        Catch ex As Exception
            Utils.LogError("frmIPAddressToScan.btnAdd_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' btnAdd starts disabled, so it stays off until an octet changes. After that, it is off
    ''' whenever Utils.CompareByteArray returns True for the two addresses and on otherwise.
    ''' </summary>
    Private Sub ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStart1.ValueChanged, txtStart2.ValueChanged, txtStart3.ValueChanged, txtStart4.ValueChanged, txtEnd1.ValueChanged, txtEnd2.ValueChanged, txtEnd3.ValueChanged, txtEnd4.ValueChanged
        Try
            If Utils.CompareByteArray(GetStartAddr, GetEndAddr) Then
                btnAdd.Enabled = False
            Else
                btnAdd.Enabled = True
            End If
        Catch ex As Exception
            Utils.LogError("frmIPAddressToScan.ValueChanged", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the address octet by octet from the editors in order, so editors 192, 168, 1 and 10
    ''' give bytes {192, 168, 1, 10}. The editors limit each value to 0 to 255, which CByte can
    ''' hold. If any conversion throws, the error is logged and Nothing is returned.
    ''' </summary>
    Private Function GetStartAddr() As Byte()
        Dim ip As Byte() = Nothing
        Try
            Dim ipArray(3) As Byte
            ipArray(0) = CByte(txtStart1.Value)
            ipArray(1) = CByte(txtStart2.Value)
            ipArray(2) = CByte(txtStart3.Value)
            ipArray(3) = CByte(txtStart4.Value)
            ip = ipArray
        Catch ex As Exception
            Utils.LogError("frmIPAddressToScan.GetStartAddr", ex, False)
        End Try
        Return ip
    End Function
    ''' <summary>
    ''' Mirrors GetStartAddr for the four end-address editors.
    ''' </summary>
    Private Function GetEndAddr() As Byte()
        Dim ip As Byte() = Nothing
        Try
            Dim ipArray(3) As Byte
            ipArray(0) = CByte(txtEnd1.Value)
            ipArray(1) = CByte(txtEnd2.Value)
            ipArray(2) = CByte(txtEnd3.Value)
            ipArray(3) = CByte(txtEnd4.Value)
            ip = ipArray
        Catch ex As Exception
            Utils.LogError("frmIPAddressToScan.GetEndAddr", ex, False)
        End Try
        Return ip
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmIPAddressToScan.btnCancel_Click")
        ' Hiding keeps the form object alive for the caller, and the caller's table has not been
        ' touched.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine("frmIPAddressToScan.btnOK_Click")
        Try
            ' Copies values by column position 0 and 1, so both tables must keep their columns in
            ' the same order. If the copy throws, the error is logged and the dialog ends with
            ' Abort, so the caller does not take the list as changed.
            dtNetworkScanList.Rows.Clear()
            Dim nrowsource As DataRow
            Dim nrow As DataRow
            For Each nrowsource In m_dtNetworkScanList.Rows
                nrow = dtNetworkScanList.NewRow
                nrow(0) = nrowsource(0)
                nrow(1) = nrowsource(1)
                dtNetworkScanList.Rows.Add(nrow)
            Next
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Utils.LogError("frmIPAddressToScan.btnOK_Click", ex, False)
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End Try
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Selecting the whole octet on focus lets typing replace it instead of adding to it.
    ''' </summary>
    Private Sub txtStart1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStart1.GotFocus
        txtStart1.SelectAll()
    End Sub
    Private Sub txtStart2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStart2.GotFocus
        txtStart2.SelectAll()
    End Sub
    Private Sub txtStart3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStart3.GotFocus
        txtStart3.SelectAll()
    End Sub
    Private Sub txtStart4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStart4.GotFocus
        txtStart4.SelectAll()
    End Sub
    Private Sub txtEnd1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEnd1.GotFocus
        txtEnd1.SelectAll()
    End Sub
    Private Sub txtEnd2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEnd2.GotFocus
        txtEnd2.SelectAll()
    End Sub
    Private Sub txtEnd3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEnd3.GotFocus
        txtEnd3.SelectAll()
    End Sub
    Private Sub txtEnd4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEnd4.GotFocus
        txtEnd4.SelectAll()
    End Sub

    ''' <summary>
    ''' Cancelling activation keeps cells from being edited in place. A click instead selects the
    ''' clicked row alone, after clearing any earlier selection.
    ''' </summary>
    Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles UltraGrid1.BeforeCellActivate
        Try
            Dim rownum As Integer = e.Cell.Row.Index
            UltraGrid1.Selected.Rows.Clear()
            UltraGrid1.Rows(rownum).Selected = True
            e.Cancel = True
        Catch ex As Exception
            Utils.LogError("frmIPAddressToScan.UltraGrid1_BeforeCellActivate", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps Remove enabled only while a row is selected.
    ''' </summary>
    Private Sub UltraGrid1_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles UltraGrid1.AfterSelectChange
        If UltraGrid1.Selected.Rows.Count > 0 Then
            btnRemove.Enabled = True
        Else
            btnRemove.Enabled = False
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            If UltraGrid1.Selected.Rows.Count > 0 Then
                ' Uses the grid row's index as the index into the table's Rows, which assumes both
                ' have the same order.
                Dim rownum As Integer = UltraGrid1.Selected.Rows(0).Index
                btnRemove.Enabled = False
                ' RemoveAt takes the row out of Rows, so later grid indices still match the table.
                m_dtNetworkScanList.Rows.RemoveAt(rownum)
            End If
        Catch ex As Exception
            Utils.LogError("frmIPAddressToScan.btnRemove_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every activation, so returning to the dialog always puts focus on the first start
    ''' octet.
    ''' </summary>
    Private Sub frmIPAddressToScan_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        txtStart1.Focus()
    End Sub
End Class
