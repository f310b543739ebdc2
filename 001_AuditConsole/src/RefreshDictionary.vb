Public Class RefreshDictionary

    Private Const cMyClass As String = "RefreshDictionary."

    ''' <summary>
    ''' Raised synchronously by UpdateStatus on the thread running Start, once for each step and
    ''' once after every processed row, so a slow handler slows the whole refresh.
    ''' </summary>
    Public Event StatChanged As RefreshEventHandler

    Private m_CallBackMethod As RefreshComplete   'Call this method when complete
    Private m_db As DBAccess                      'Database to use
    Private m_NumToProcess As Integer             'How many to process
    Private m_Count As Integer                    'How many have been processed
    Private m_CurrentStat As String               'Current status

    Private m_Result As String = ""               'Result empty string or message
    Private m_Abort As Boolean = False

    ''' <summary>
    ''' Start checks m_Abort only at the top of each row in its two per-row loops, so an abort takes
    ''' effect at the next signature or licence row, not during a database call.
    ''' </summary>
    Public WriteOnly Property Abort() As Boolean
        Set(ByVal Value As Boolean)
            m_Abort = True
        End Set
    End Property

    ''' <summary>
    ''' Start clears this at the beginning of every run, so it is empty after a run that completed
    ''' or was aborted, and holds the exception message if any step threw.
    ''' </summary>
    Public ReadOnly Property Result() As String
        Get
            Return m_Result
        End Get
    End Property

    ''' <summary>
    ''' Both are stored for Start, which invokes ac exactly once at the end of every run, whether it
    ''' completed, was aborted or failed.
    ''' </summary>
    Public Sub New(ByVal ac As RefreshComplete, ByRef db As DBAccess)
        m_CallBackMethod = ac
        m_db = db
    End Sub

    ''' <summary>
    ''' Listeners receive the current m_NumToProcess and m_Count, so the same counters double as the
    ''' progress bar's maximum and position for whichever phase is running.
    ''' </summary>
    Private Sub UpdateStatus(ByVal Mess As String)
        m_CurrentStat = Mess
        Dim ea As New RefreshEventArgs(Mess, m_NumToProcess, m_Count)
        RaiseEvent StatChanged(Me, ea)
    End Sub

    Public Sub Start()
        Trace.WriteLine("RefreshDictionary.Start")

        ' Clearing the result first stops a message from an earlier failed run being reported
        ' after a later run that succeeds.
        m_Result = ""
        UpdateStatus("Start")

        Dim strSQL As String
        Dim strErr As String = Nothing
        Dim StartTime As Date


        Try
            'Record start time
            StartTime = Date.Now

            ' Delete all rows from the SWLicenceCounts table
            Trace.WriteLine("RefreshDictionary.Start Clear current licence counts")
            ' The licence table is emptied and every found file is reset before matching, so a
            ' file that matches no signature ends with PAID 0 and Identifying 0 and is left out of
            ' the licence rebuild below.
            UpdateStatus("Clear current licence counts")
            strSQL = _
              "DELETE FROM SWLicenceCounts"
            strErr = m_db.ExecuteNonQuery(strSQL)

            'Clear found files
            Trace.WriteLine("RefreshDictionary.Start Clear found file references")
            strSQL = _
              "UPDATE Win32FilesFound " & _
              "SET Win32FilesFoundPAID = 0, " & _
                  "Win32FilesFoundCommon = 0, " & _
                  "Win32FilesFoundIdentifying = 0"
            strErr = m_db.ExecuteNonQuery(strSQL)

            'Get count of items to do.
            Trace.WriteLine("RefreshDictionary.Start Calculating how many to do?")
            UpdateStatus("How many to process")
            strSQL = _
              "SELECT COUNT(*) " & _
              "FROM SWSignatureData"
            ' ExecuteScalar hands back the count as a string, which is parsed here; this figure
            ' only feeds the progress events until it is replaced by the loaded row count.
            strErr = m_db.ExecuteScalar(strSQL)
            m_NumToProcess = CInt(strErr)
            Trace.WriteLine("RefreshDictionary.Start Number to process = " & m_NumToProcess)

            'Get the signatures that have some identifying files in them
            UpdateStatus("Load signature data")
            Trace.WriteLine("RefreshDictionary.Start Load Signature Data")
            strSQL = _
              "SELECT AID, FileName, Magic, [Size], Identifying " & _
              "FROM SWSignatureData "
            Dim SignTable As New DataTable
            m_db.FillDataTable(strSQL, SignTable)
            m_NumToProcess = SignTable.Rows.Count

            'Now do the work
            UpdateStatus("Update files found")
            Trace.WriteLine("RefreshDictionary.Start Start to update files found")
            m_Count = 0
            ' Each signature row stamps its AID and identifying flag on every found file with the
            ' same name, magic and size; if two signatures match the same file, the one processed
            ' later overwrites the earlier.
            For Each row As DataRow In SignTable.Rows
                'D/B operations
                If m_Abort Then
                    Trace.WriteLine("RefreshDictionary.Start Abort requested")
                    ' Exit Try skips every later step, including clearing Win32FileMatchChanges,
                    ' and leaves the licence table partly rebuilt; m_Result stays empty and the
                    ' callback still runs.
                    Exit Try
                End If
                ' Single quotes in the decrypted file name are doubled so the name stays one SQL
                ' string literal; a name containing one quote gets two in the statement.
                strSQL = _
                  "UPDATE Win32FilesFound " & _
                  "SET Win32FilesFoundPAID = " & CStr(row(0)) & ", " & _
                      "Win32FilesFoundIdentifying = " & CStr(row(4)) & " " & _
                  "WHERE Win32FilesFoundFileName = '" & EnDeCrypt(CStr(row(1))).Replace("'", "''") & "' " & _
                    "AND Win32FilesFoundMagic = " & CStr(row(2)) & " " & _
                    "AND Win32FilesFoundSize = " & CStr(row(3)) & ";"
                strErr = m_db.ExecuteNonQuery(strSQL)
                m_Count += 1
                ' With 12000 signatures this traces at 5000 and 10000, while a status event still
                ' fires for every row.
                If m_Count Mod 5000 = 0 Then
                    Trace.WriteLine("RefreshDictionary.Start Done " & m_Count)
                End If
                UpdateStatus("Update files found")
            Next

            Trace.WriteLine("RefreshDictionary.Start Update files found complete " & m_Count)
            UpdateStatus("Update files found, complete")

            Trace.WriteLine("RefreshDictionary.Start Update licence counts")
            ' Only files marked identifying whose PAID has a matching SWPackage row survive the
            ' inner join, so files reset to PAID 0 normally drop out here.
            strSQL = _
              "SELECT Win32FilesFound.AID, " & _
                    "Win32FilesFound.Win32FilesFoundPAID, " & _
                    "SWPackage.CryPackage " & _
              "FROM SWPackage " & _
                "INNER JOIN Win32FilesFound ON SWPackage.AID = Win32FilesFound.Win32FilesFoundPAID " & _
              "WHERE (((Win32FilesFound.Win32FilesFoundIdentifying)=1));"
            UpdateStatus("Update licence counts")
            Dim FileTable As New DataTable
            m_db.FillDataTable(strSQL, FileTable)
            m_NumToProcess = FileTable.Rows.Count
            m_Count = 0
            For Each row As DataRow In FileTable.Rows
                'D/B operations
                If m_Abort Then
                    Trace.WriteLine("RefreshDictionary.Start Abort requested")
                    Exit Try
                End If
                ' Each identifying file yields its own row with count 1, so an asset with two
                ' identifying files for one package gets two rows rather than one row with count
                ' 2.
                strSQL = _
                  "INSERT INTO SWLicenceCounts(AID, PAID, SWLicCount, SWLicPackage) " & _
                  "VALUES(" & CStr(row(0)) & ", " & CStr(row(1)) & ", " & CStr(1) & ", '" & EnDeCrypt(CStr(row(2))).Replace("'", "''") & "');"
                m_db.ExecuteNonQuery(strSQL)
                m_Count += 1
                UpdateStatus("Update files found")
            Next
            Trace.WriteLine("RefreshDictionary.Start Update licence count complete " & m_Count)

            'Now do the change data
            strSQL = _
              "SELECT DISTINCT AID " & _
              "FROM Win32FileMatchChanges"
            ' Win32FileMatchChanges supplies, per asset, the software written to the change log as
            ' old values, while the freshly rebuilt SWLicenceCounts supplies the new values.
            Dim MatchDT As New DataTable
            m_db.FillDataTable(strSQL, MatchDT)
            Trace.WriteLine("RefreshDictionary.Start Get count of assets that have changed = " & MatchDT.Rows.Count)
            Dim AID As Integer
            Dim dtCurrent As DataTable
            Dim dtNew As DataTable
            Dim pack As String
            Dim packNew As String
            Dim Desc As String
            Dim DescNew As String
            Dim FoundMatch As Boolean
            Dim MajCurrent As String
            Dim MajNew As String
            Dim Maj As String
            Dim i As Integer
            Dim j As Integer
            For Each row As DataRow In MatchDT.Rows
                'Get the asset ID
                AID = CInt(row(0))
                'Current software for this asset....
                strSQL = _
                  "SELECT SWPacPackage, SWPacMajor, SWPacMinor, SWPacCompany " & _
                  "FROM Win32FileMatchChanges " & _
                  "WHERE AID = " & CStr(AID)
                ' Both tables are rebuilt for every asset, and both select package, major, minor
                ' and company in that column order, which the index-based reads below rely on.
                dtCurrent = New DataTable
                m_db.FillDataTable(strSQL, dtCurrent)
                strSQL = _
                  "SELECT SWPackage.CryPackage,SWPackage.MajorVersion,SWPackage.MinorVersion,SWPackage.Company " & _
                  "FROM SWLicenceCounts " & _
                  "INNER JOIN SWPackage ON SWLicenceCounts.PAID = SWPackage.AID " & _
                  "WHERE SWLicenceCounts.AID = " & CStr(AID)
                dtNew = New DataTable
                m_db.FillDataTable(strSQL, dtNew)
                'See if any have already been deleted
                Trace.WriteLine("RefreshDictionary.Start B Current '" & dtCurrent.TableName & "' rows " & dtCurrent.Rows.Count)
                Trace.WriteLine("RefreshDictionary.Start B New '" & dtNew.TableName & "' rows " & dtNew.Rows.Count)
                ' Row counts are traced before and after this call so its effect on both tables
                ' can be seen in the trace.
                RemoveEqualRows(dtCurrent, dtNew)
                Trace.WriteLine("RefreshDictionary.Start A Current '" & dtCurrent.TableName & "' rows " & dtCurrent.Rows.Count)
                Trace.WriteLine("RefreshDictionary.Start A New '" & dtNew.TableName & "' rows " & dtNew.Rows.Count)
                ' Pairing is tried only when both sides still have rows; otherwise everything left
                ' falls straight through to the removed and added loops.
                If dtCurrent.Rows.Count > 0 AndAlso dtNew.Rows.Count > 0 Then
                    FoundMatch = False
                    ' The first pair with equal decrypted package names is logged as changed, and
                    ' FoundMatch then leaves both loops, so at most one changed entry is written
                    ' per asset; any other rows are logged as removed or added.
                    For i = 0 To dtCurrent.Rows.Count - 1
                        If dtCurrent.Rows(i).IsNull(0) Then
                            pack = ""
                        Else
                            pack = EnDeCrypt(CStr(dtCurrent.Rows(i)(0)))
                        End If
                        For j = 0 To dtNew.Rows.Count - 1
                            If dtNew.Rows(j).IsNull(0) Then
                                packNew = ""
                            Else
                                packNew = EnDeCrypt(CStr(dtNew.Rows(j)(0)))
                            End If
                            ' A null package name on both sides becomes an empty string on both
                            ' sides, so two unnamed rows also count as a match.
                            If pack = packNew Then
                                If dtCurrent.Rows(i).IsNull(1) Then
                                    MajCurrent = ""
                                Else
                                    MajCurrent = EnDeCrypt(CStr(dtCurrent.Rows(i)(1)))
                                End If
                                If dtCurrent.Rows(i).IsNull(2) Then
                                    Maj = ""
                                Else
                                    Maj = EnDeCrypt(CStr(dtCurrent.Rows(i)(2)))
                                End If
                                If dtNew.Rows(j).IsNull(1) Then
                                    DescNew = ""
                                Else
                                    DescNew = EnDeCrypt(CStr(dtNew.Rows(j)(1)))
                                End If
                                If dtNew.Rows(j).IsNull(2) Then
                                    MajNew = ""
                                Else
                                    MajNew = EnDeCrypt(CStr(dtNew.Rows(j)(2)))
                                End If
                                ' With major "2" and minor "1" the old value is written as "2 1";
                                ' the new value is built the same way from dtNew's major and
                                ' minor.
                                Desc = MajCurrent & " " & Maj
                                DescNew = DescNew & " " & MajNew
                                strSQL = _
                                  "INSERT INTO Changes(AID, TableName, ColumnName, Description, OldValue, NewValue) " & _
                                  "VALUES(" & CStr(AID) & ",'Software','" & pack.Replace("'", "''") & "','Software changed','" & Desc.Replace("'", "''") & "','" & DescNew.Replace("'", "''") & "')"
                                m_db.ExecuteNonQuery(strSQL)
                                'Now delete both rows
                                dtCurrent.Rows(i).Delete()
                                dtNew.Rows(j).Delete()
                                dtCurrent.AcceptChanges()
                                dtNew.AcceptChanges()
                                'Note that we have a match
                                FoundMatch = True
                                Exit For
                            End If
                        Next
                        If FoundMatch Then Exit For
                    Next
                End If
                ' Leftover old rows are consumed from index 0; AcceptChanges after each Delete
                ' shrinks Rows.Count, which is what ends this loop.
                While dtCurrent.Rows.Count > 0
                    Dim drow As DataRow = dtCurrent.Rows(0)
                    'Remove Software
                    If drow.IsNull(0) Then
                        pack = ""
                    Else
                        pack = EnDeCrypt(CStr(drow(0)))
                    End If
                    If drow.IsNull(1) Then
                        MajCurrent = ""
                    Else
                        MajCurrent = CStr(drow(1))
                    End If
                    If drow.IsNull(2) Then
                        Maj = ""
                    Else
                        Maj = CStr(drow(2))
                    End If
                    If drow.IsNull(3) Then
                        Desc = ""
                    Else
                        Desc = CStr(drow(3))
                    End If
                    Desc = MajCurrent & " " & Maj
                    ' Rows with an empty package name are discarded without writing a change
                    ' entry.
                    If pack.Length > 0 Then
                        strSQL = _
                          "INSERT INTO Changes(AID, TableName, ColumnName, Description, OldValue, NewValue) " & _
                          "VALUES(" & CStr(AID) & ",'Software','" & pack.Replace("'", "''") & "','Software removed','" & Desc.Replace("'", "''") & "','')"
                        m_db.ExecuteNonQuery(strSQL)
                    End If
                    dtCurrent.Rows(0).Delete()
                    dtCurrent.AcceptChanges()
                End While
                ' Every row still left in dtNew is logged as added, using the same take-row-0,
                ' delete and accept pattern to drain the table.
                While dtNew.Rows.Count > 0
                    Dim drow As DataRow = dtNew.Rows(0)
                    If drow.IsNull(0) Then
                        packNew = ""
                    Else
                        packNew = EnDeCrypt(CStr(drow(0)))
                    End If
                    If drow.IsNull(1) Then
                        MajNew = ""
                    Else
                        MajNew = CStr(drow(1))
                    End If
                    If drow.IsNull(2) Then
                        Maj = ""
                    Else
                        Maj = CStr(drow(2))
                    End If
                    If drow.IsNull(3) Then
                        DescNew = ""
                    Else
                        DescNew = CStr(drow(3))
                    End If
                    DescNew = MajNew & " " & Maj
                    'Add Software
                    If packNew.Length > 0 Then
                        strSQL = _
                          "INSERT INTO Changes(AID, TableName, ColumnName, Description, OldValue, NewValue) " & _
                          "VALUES(" & CStr(AID) & ",'Software','" & packNew.Replace("'", "''") & "','Software added','','" & DescNew.Replace("'", "''") & "')"
                        m_db.ExecuteNonQuery(strSQL)
                    End If
                    dtNew.Rows(0).Delete()
                    dtNew.AcceptChanges()
                End While
            Next
            'Remove all rows just checked against
            If MatchDT.Rows.Count > 0 Then
                strSQL = _
                  "DELETE FROM Win32FileMatchChanges"
                m_db.ExecuteNonQuery(strSQL)
            End If
            UpdateStatus("Complete")
            Trace.WriteLine("RefreshDictionary.Start Complete in " & Date.Now.Subtract(StartTime).ToString)
        Catch ex As Exception
            ' Any failing database call or conversion ends the run here with its message kept for
            ' Result; work already written to the database is left in place.
            m_Result = ex.Message
        End Try
        Trace.WriteLine("RefreshDictionary.Start COMPLETE " & strErr)
        ' Reached after completion, abort and failure alike, on the thread that called Start.
        m_CallBackMethod.Invoke()
    End Sub

End Class
