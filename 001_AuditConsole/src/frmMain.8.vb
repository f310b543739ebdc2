Imports System.Data
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.IO
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinStatusBar

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private Function DisplayAssetReport(ByVal AID As Integer) As Boolean
        Trace.WriteLine("frmMain.DisplayAssetReport AID " & AID)
        Dim bResults As Boolean = False
        Try
            ' The filter compares AID as quoted text, and exactly one matching row is required.
            ' Zero rows or duplicate rows log the count and return False.
            Dim rowAssets() As DataRow = Me.m_dtTreeAsset.Select("AID = '" & AID & "'")
            If Not rowAssets.Length = 1 Then
                Trace.WriteLine("frmMain.DisplayAssetReport Failed to find AssetID for " & AID & " result " & rowAssets.Length)
                Return bResults
            End If

            ' The first column of the matched row becomes the asset identifier that is later
            ' stored in CurrentAssetID.
            Dim AssetID As String = rowAssets(0).Item(0)

            ' The cache holds two files per asset, named by AID. For AID 42 they are UserBase &
            ' AssetSummaryCache & "\42.html" and "\42.sql".
            Dim htmlFileName As String = UserSettings.UserBase & UserSettings.AssetSummaryCache & "\" & AID & ".html"
            Dim sqlFileName As String = UserSettings.UserBase & UserSettings.AssetSummaryCache & "\" & AID & ".sql"

            Trace.WriteLine("frmMain.DisplayAssetReport AssetID '" & AssetID & "'")

            Dim stBtn As Infragistics.Win.UltraWinToolbars.StateButtonTool
            ' The checked state of the ID_HtmlView toggle decides whether the cache is used and
            ' whether the browser shows the report.
            stBtn = CType(UltraToolbarsManager1.Tools("ID_HtmlView"), StateButtonTool)

            ' A cache hit needs the toggle checked and both files present. Otherwise control falls
            ' through and the report is generated.
            If stBtn.Checked AndAlso System.IO.File.Exists(htmlFileName) AndAlso System.IO.File.Exists(sqlFileName) Then
                Windows.Forms.Application.DoEvents()

                ' The cached HTML overwrites the temporary HTML file, replacing any earlier
                ' report.
                File.Copy(htmlFileName, Me.m_tmpHTMLFile, True)
                CurrentAssetID = AssetID
                AxWebBrowser1.Navigate(htmlFileName)
                AxWebBrowser1.Visible = True
                AxWebBrowser1.Width = 1000
                ReportReadyToPrint = True
                bResults = True
                ' The saved report SQL is rerun so the grid is refilled without opening the
                ' generation dialog.
                Dim rptSql As String
                Using rptReader As StreamReader = File.OpenText(sqlFileName)
                    rptSql = rptReader.ReadToEnd()
                End Using
                RunQuery(rptSql, False, False)
                Return bResults

            End If
            ' On a cache miss, the dialog writes its HTML straight to the cache path and exposes
            ' the report SQL through Report.
            Dim thisAsset As New frmGenerateReport()
            thisAsset.AID = AID
            thisAsset.db = m_db
            thisAsset.tmpXMLFile = m_tmpXMLFile
            thisAsset.tmpHTMLFile = htmlFileName
            thisAsset.applocation = UserSettings.UserBase

            Dim dr As DialogResult
            ' Any result other than OK resets the background and returns False.
            dr = thisAsset.ShowDialog(Me)
            If dr = DialogResult.OK Then
                Windows.Forms.Application.DoEvents()
                CurrentAssetID = AssetID
                Dim tmpError As String = ""
                ' Only the third RunQuery argument changes with the toggle: False when the HTML
                ' view is on, True when it is off.
                If stBtn.Checked Then
                    tmpError = RunQuery(thisAsset.Report, False, False)
                Else
                    tmpError = RunQuery(thisAsset.Report, False, True)
                End If
                ' RunQuery signals failure with a non-empty string. Returning here leaves no .sql
                ' file, so the next call regenerates the report.
                If tmpError.Length > 0 Then
                    Trace.WriteLine("frmMain.DisplayAssetReport RunQuery failed")
                    Return bResults
                End If
                ' A failed copy is only traced, and the method carries on.
                Try
                    File.Copy(htmlFileName, Me.m_tmpHTMLFile, True)
                Catch ex As Exception
                    Trace.WriteLine("frmMain.DisplayAssetReport Copy Err " & ex.Message)
                End Try

                If stBtn.Checked Then
                    If System.IO.File.Exists(htmlFileName) Then

                        Windows.Forms.Application.DoEvents()

                        ' The .sql file is written only after the HTML exists, so a later cache
                        ' hit always finds the pair that was produced together.
                        Dim rptWriter As StreamWriter = File.CreateText(sqlFileName)
                        rptWriter.Write(thisAsset.Report)
                        rptWriter.Close()

                        CurrentAssetID = AssetID
                        AxWebBrowser1.Navigate(htmlFileName)
                        AxWebBrowser1.Visible = True
                        AxWebBrowser1.Width = 1000
                        ReportReadyToPrint = True
                        bResults = True
                        Return bResults
                    Else
                        ' The dialog returned OK but wrote no HTML, so the background is reset and
                        ' False is returned.
                        SetDefaultBackGround()
                    End If
                End If
            Else
                SetDefaultBackGround()
            End If
        Catch ex As Exception
            ' Exceptions are logged and the method returns False.
            Utils.LogError("frmMain.DisplayAssetReport", ex, False)
        End Try
        Return bResults
    End Function


    ''' <summary>
    ''' Titles each result band from the Title column of m_Queries and sets the width or visibility
    ''' of every column.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        Trace.WriteLine("frmMain.UltraGrid1_InitializeLayout")
        Try
            Dim hideText As String
            Dim QueryCount As Integer
            Dim Bands As Integer
            Dim BandIndex As Integer
            Bands = e.Layout.Bands.Count
            ' -1 marks that no query table is loaded, which is kept apart from a loaded table with
            ' zero rows.
            QueryCount = -1
            If Not Me.m_Queries Is Nothing Then
                QueryCount = Me.m_Queries.Rows.Count()
            End If
            For BandIndex = 0 To Bands - 1

                If Not Me.m_Queries Is Nothing Then
                    ' With a single band, that band takes the title of query row 0 when any
                    ' queries exist.
                    If Bands = 1 Then
                        If QueryCount > 0 Then
                            Dim rowText As String
                            rowText = Me.m_Queries.Rows.Item(BandIndex).Item("Title")
                            e.Layout.Bands(BandIndex).Header.Caption = rowText
                            e.Layout.Bands(BandIndex).HeaderVisible = True
                        Else
                            e.Layout.Bands(BandIndex).HeaderVisible = False
                        End If
                    Else
                        ' With several bands, band 0 never shows a header and band i takes the
                        ' title of query row i-1. For example, 3 bands and 2 queries give band 1
                        ' row 0 and band 2 row 1. Bands past the query count are hidden.
                        If QueryCount > 0 Then
                            If BandIndex > 0 And BandIndex <= QueryCount Then
                                Dim rowText As String
                                rowText = Me.m_Queries.Rows.Item(BandIndex - 1).Item("Title")
                                e.Layout.Bands(BandIndex).Header.Caption = rowText
                                e.Layout.Bands(BandIndex).HeaderVisible = True
                            Else
                                e.Layout.Bands(BandIndex).HeaderVisible = False
                            End If
                        Else
                            ' QueryCount is 0 in this branch, so the test is false for every band
                            ' and the header is hidden.
                            If BandIndex < QueryCount Then
                                Dim rowText As String
                                rowText = Me.m_Queries.Rows.Item(BandIndex).Item("Title")
                                e.Layout.Bands(BandIndex).Header.Caption = rowText
                                e.Layout.Bands(BandIndex).HeaderVisible = True
                            Else
                                e.Layout.Bands(BandIndex).HeaderVisible = False
                            End If
                        End If
                    End If
                Else
                    e.Layout.Bands(BandIndex).HeaderVisible = False
                End If

                For j As Integer = 0 To e.Layout.Bands(BandIndex).Columns.Count - 1
                    hideText = e.Layout.Bands(BandIndex).Columns(j).Header.Caption.ToLower
                    ' Captions are lowercased first, so a leading "Row###" column of any case
                    ' becomes a 40-pixel column with a blank caption.
                    If j = 0 AndAlso hideText = "row###" Then
                        e.Layout.Bands(BandIndex).Columns.Item(j).Width = 40
                        e.Layout.Bands(BandIndex).Columns.Item(j).Header.Caption = ""
                    Else
                        ' These identifier columns are hidden, but they still receive a width
                        ' below.
                        If hideText = "aid" Or hideText = "rowid" Or hideText = "said" Or hideText = "hiddencol" Then
                            e.Layout.Bands(BandIndex).Columns.Item(j).Hidden = True
                        End If
                        ' A second column captioned with two spaces is widened to 400 only when
                        ' the dataset holds one table. All other columns get 170. m_CurrentDS must
                        ' be set, or the exception is logged.
                        If j = 1 AndAlso Me.m_CurrentDS.Tables.Count = 1 AndAlso hideText = "  " Then
                            e.Layout.Bands(BandIndex).Columns.Item(j).Width = 400
                        Else
                            e.Layout.Bands(BandIndex).Columns.Item(j).Width = 170
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            Utils.LogError("frmMain.UltraGrid1_InitializeLayout", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shuts down the child forms' database access, then the main database. It then deletes both
    ''' temporary files and saves the user settings. Each stage has its own Try, so a failure in one
    ''' does not skip the later ones.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Trace.WriteLine("frmMain.frmMain_Closed")
        Try
            ' The child forms may never have been created, so each is checked before ShutdownDB.
            If Not Me.m_frmInventoryUpdate Is Nothing Then
                Me.m_frmInventoryUpdate.ShutdownDB()
            End If
            If Not Me.m_frmAuditAssets Is Nothing Then
                Me.m_frmAuditAssets.ShutdownDB()
            End If
            If Not Me.m_db Is Nothing Then
                Me.m_db.Shutdown()
            End If
        Catch ex As Exception
            Trace.WriteLine("frmMain.frmMain_Closed Err " & ex.Message)
        End Try
        Try
            If File.Exists(Me.m_tmpXMLFile) Then
                File.Delete(Me.m_tmpXMLFile)
            End If
        Catch ex As Exception
            Trace.WriteLine("frmMain.frmMain_Closed Err " & ex.Message)
        End Try
        Try
            If File.Exists(Me.m_tmpHTMLFile) Then
                File.Delete(Me.m_tmpHTMLFile)
            End If
        Catch ex As Exception
            Trace.WriteLine("frmMain.frmMain_Closed Err " & ex.Message)
        End Try
        Try
            ' The saved window position and size are traced before being persisted.
            Trace.WriteLine("frmMain.frmMain_Closed XPos " & UserSettings.Console_XPos)
            Trace.WriteLine("frmMain.frmMain_Closed YPos " & UserSettings.Console_YPos)
            Trace.WriteLine("frmMain.frmMain_Closed Height " & UserSettings.Console_Height)
            Trace.WriteLine("frmMain.frmMain_Closed Width " & UserSettings.Console_Width)
            UserSettings.SaveUserSettings()
        Catch ex As Exception
            Utils.LogError("frmMain.frmMain_Closed", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the status panel's label and tooltip from the current connection string, leaving
    ''' the password out of the tooltip for SQL Server connections. m_db must already exist.
    ''' </summary>
    Private Sub UpdateDBConnection()
        Dim ConnString As String = Me.m_db.ConnectionString

        ' The path is cleared first, so only the JET branch below leaves a value in it.
        Me.m_MSAccessPath = ""
        If ConnString Is Nothing Then
            Me.m_panelDBConn.Text = "Database not selected"
            Me.m_panelDBConn.ToolTipText = "Open or create a new database from file menu"
            Exit Sub
        End If

        Dim bSQLServerConn As Boolean = False
        Dim DataSource As String = ""
        Dim UserID As String = ""
        Dim CatalogBase As String = ""

        Dim tmpstring As String = ConnString
        Dim valid As String
        Dim pair() As String
        Dim [each] As String
        ' Each segment is split on "=". Keys must match exactly, including case and spaces. Empty
        ' segments, such as one after a trailing semicolon, fall to Case Else.
        For Each [each] In tmpstring.Split(";")
            pair = [each].Split("=")
            Select Case pair(0)
                Case "Provider"
                    ' Only the provider written exactly as 'SQLOLEDB', with single quotes, selects
                    ' the SQL Server label.
                    If pair(1) = "'SQLOLEDB'" Then
                        bSQLServerConn = True
                    End If
                Case "Data Source"
                    ' Doubled single quotes in the data source are collapsed to one.
                    DataSource = pair(1).Replace("''", "'")
                Case "User ID"
                    UserID = pair(1)
                ' The password value is read but deliberately ignored.
                Case "Password"
                Case "Initial Catalog"
                    CatalogBase = pair(1)
                Case Else
            End Select
        Next
        If bSQLServerConn Then
            ' For example, Data Source=srv and Initial Catalog=Audit give "Database (SQL)
            ' srv:Audit".
            Me.m_panelDBConn.Text = "Database (SQL) " & DataSource & ":" & CatalogBase
            Dim passwordIndex As Integer
            ' The tooltip text is cut from "Password=" up to the next semicolon. For example,
            ' "A=1;Password=x;B=2" becomes "A=1;;B=2". When the password comes last, everything
            ' after it is dropped.
            passwordIndex = ConnString.IndexOf("Password=")
            If (passwordIndex = -1) Then
                valid = ConnString
            Else
                Dim endPassword As Integer
                endPassword = ConnString.IndexOf(";", passwordIndex)
                valid = ConnString.Substring(0, passwordIndex)
                If endPassword <> -1 Then
                    valid = valid & ConnString.Substring(endPassword)
                End If
            End If
        Else
            ' Surrounding quotes are trimmed before the data source file is looked up.
            Me.m_MSAccessPath = API.FindAssociatedApplication(DataSource.Trim("'"))
            Me.m_panelDBConn.Text = "Database (JET) " & Path.ChangeExtension(Path.GetFileName(DataSource), Nothing)
            ' For JET connections the tooltip shows the connection string unchanged.
            valid = ConnString
        End If
        Me.m_panelDBConn.ToolTipText = valid
    End Sub

    ''' <summary>
    ''' Every toolbar click is forwarded to Cmds by its tool key, so commands are dispatched there
    ''' rather than here.
    ''' </summary>
    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Trace.WriteLine("frmMain.UltraToolbarsManager1_ToolClick " & e.Tool.Key)
        Cmds(e.Tool.Key)
    End Sub

End Class
