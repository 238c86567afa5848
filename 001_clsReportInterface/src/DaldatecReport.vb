Imports Microsoft.Win32

Module DaldatecReport
    ''' <summary>
    ''' Fills tblInventoryReports with rows for the report named in Report_Info, and sets
    ''' Report_Info.AutoSQL as the record selection the report is run with. It first looks up the
    ''' report title, then branches on the exact report file name. Each known branch shows the
    ''' work-file notice, deletes this user's earlier rows for the same report file, and runs a
    ''' fixed sequence of INSERT ... SELECT statements through Execute_SQL. Later statements
    ''' aggregate rows written by earlier ones, so the order inside a branch must be kept.
    ''' </summary>
    Public Sub Preprocess_Daldatec(ByVal Report_Info As Report_Stuff)
        Dim cnnADO As SqlClient.SqlConnection
        Dim dsData As DataSet
        Dim dsData2 As DataSet
        Dim strSQL As String = ""
        Dim strBegDate As String
        Dim strEndDate As String
        Dim strTodayDate As String
        Dim ds As DataSet
        Dim dr As DataRow
        Dim strReportName As String
        Dim frmWait As frmProgress
        ' True when the "PickupDate" report parameter asks for distributions to be dated by order
        ' pickup rather than by confirmation. Only the inventory-recap branch reads it.
        Dim PickupDate As Boolean
        Dim i_NumRecords As Long
        Dim i_Counter As Long
        Dim ds2 As DataSet
        Dim dr2 As DataRow
        Dim ds3 As DataSet
        Dim dr3 As DataRow
        Dim i_Counter2 As Long
        ' A failing step closes the progress window before its error goes on to the caller.
        On Error GoTo Close_Wait

        dsData = New DataSet
        dsData2 = New DataSet
        cnnADO = New SqlClient.SqlConnection
        Dim strReportTitle As String = ""
        ' Single quotes are doubled so these two values can sit inside the string literals of the
        ' statements below. UserName and RecordDescription are the keys that scope every delete,
        ' every insert and every balance aggregation, so one user's rows for one report never mix
        ' with another report's rows.
        Dim strUserID As String = Replace(Report_Info.UserID, "'", "''")
        Dim strReportFile As String = Replace(Report_Info.ReportName, "'", "''")
        'Retrieve the Report Description to Determine the Report Type
        strSQL = "Select Description from tblReport where filename='" & Replace(Report_Info.ReportName, "'", "''") & "'"
        ds = New DataSet
        ' Get_Dataset fills ds with the tblReport row or rows for this file name. The title is
        ' only used as the progress window caption.
        Call Get_Dataset(ds, strSQL, Report_Info)
        If ds Is Nothing Then
        Else
            ' If several rows match, the loop leaves the last Description. If none match, the
            ' title stays empty and the progress window opens with a blank caption.
            For Each dr In ds.Tables(0).Rows
                strReportTitle = dr.Item("Description")
            Next dr
        End If
        ds.Dispose()
        GC.Collect()
        'At this point the report type is "Daldatec"
        strReportName = Report_Info.ReportName
        ' The match is on the exact report file name. Several file names share one branch because
        ' those reports read the same work-file layout.
        Select Case strReportName
            ' Agency receivable branch, built per agency. Numbered RecordTypes ('1) Beginning
            ' Balance', '2) ...', '3) Ending Balance') carry period amounts in PeriodReceiptDV.
            ' Types starting with '**' carry amounts dated after the end date in CurrentDV. The
            ' balance statements at the end tell the two apart with LEFT(RecordType,2) = '**'.
            Case "rptARStatementsByTransaction.rpt", "rptARActivityByTransaction.rpt"
                ' The notice is shown before any rows are deleted. It never stops the build: the
                ' user's answer only decides whether the notice appears again for this user and
                ' report.
                Call Confirm_Workfile(Report_Info)
                Call Debug_to_Log("Building workfile for " & Report_Info.ReportName, Report_Info)


                ' Record selection formula handed to the report. It limits the printed rows to
                ' those written under this user's name.
                Report_Info.AutoSQL = "{tblInventoryReports.UserName} = '" & Report_Info.UserID & "'"
                frmWait = New frmProgress
                frmWait.Text = strReportTitle
                frmWait.lblProgress.Text = "Building work file..."
                frmWait.Refresh()
                ' No progress bar here, because this branch has no countable loop; the label text
                ' is the only progress signal. Every statement runs synchronously in this method,
                ' so the window repaints only when Refresh is called after each label change.
                frmWait.ProgressBar1.Visible = False
                frmWait.Show()
                frmWait.lblProgress.Text = "Clearing work file..."
                frmWait.Refresh()
                ' Removes only this user's rows for this report file. Rebuilding therefore starts
                ' from an empty set and never doubles a previous run, and other users' or other
                ' reports' rows are left alone.
                strSQL = "DELETE FROM tblInventoryReports WHERE UserName  = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Establish Beg and End Dates
                strBegDate = SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False)
                ' strBegDate is a date-only literal, so '>= strBegDate' starts at midnight of the
                ' beginning day. strEndDate is the end day at 23:59:59, wrapped in CONVERT with
                ' style 102, so '<= strEndDate' covers the whole end day. Example: if Beg and End
                ' are the same day, the period runs from 00:00:00 to 23:59:59 of that day.
                strEndDate = "CONVERT(DATETIME, " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 23:59:59"), True) & ", 102)"
                ' End of the current day. Several statements below count after-period activity in
                ' CurrentDV only up to this point. The first three order statements do not test
                ' it, so their CurrentDV takes every pickup after the end date.
                strTodayDate = "CONVERT(DATETIME, " & SQLDate(CDate(Today & " 23:59:59"), True) & ", 102)"
                '*******************************************************************************************************************************
                'Calculate All Receipts
                frmWait.lblProgress.Text = "Calculating orders..."
                frmWait.Refresh()
                ' One row per picked-up order with a pickup date on or after Beg, for its service
                ' fee. A pickup on or before End gives '2) Service Fees', with the fee in
                ' PeriodReceiptDV and 0 in CurrentDV. A later pickup gives '**Orders', with 0 and
                ' the fee in CurrentDV. Example: a fee of 40 picked up the day after End becomes a
                ' '**Orders' row with CurrentDV 40, which the ending-balance step takes off the
                ' agency's current balance.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Service Fees'", "'**Orders'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, tblOrder.PickupDate, " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrder.SumSFee", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate, "tblOrder.SumSFee", "0") & " FROM tblOrder WHERE " & _
                        "tblOrder.PickupDate >= " & strBegDate & " AND tblOrder.PickedUp <> 0 "
                Call Execute_SQL(strSQL, Report_Info)
                ' Same split for the order's product cost (SumPCost) under '2) Product Costs'. The
                ' three order statements share one WHERE clause, so a single order yields up to
                ' three rows, one per charge kind, each keyed by OrderID and AgencyID.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Product Costs'", "'**Orders'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, tblOrder.PickupDate, " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrder.SumPCost", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate, "tblOrder.SumPCost", "0") & " FROM tblOrder WHERE " & _
                        "tblOrder.PickupDate >= " & strBegDate & " AND tblOrder.PickedUp <> 0 "
                Call Execute_SQL(strSQL, Report_Info)
                ' Same split for miscellaneous charges (SumMiscCost) under '2) Misc Charges'. With
                ' the two statements above, this completes the charge rows for orders picked up
                ' from Beg onward.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Misc Charges'", "'**Orders'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, tblOrder.PickupDate, " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrder.SumMiscCost", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate, "tblOrder.SumMiscCost", "0") & " FROM tblOrder WHERE " & _
                        "tblOrder.PickupDate >= " & strBegDate & " AND tblOrder.PickedUp <> 0 "
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                '*******************************************************************************************************************************
                'Calculate Newly Confirmed Receipts
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Service Fees'", "'**Orders'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, " & strBegDate & ", " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrder.SumSFee", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "tblOrder.SumSFee", "0") & " " & _
                        "FROM tblOrder WHERE " & _
                        "tblOrder.PickupDate < " & strBegDate & " AND tblOrder.PickedUp <> 0 AND tblOrder.ConfirmedDate >=" & strBegDate
                ' Runs the service-fee row for orders picked up before Beg but confirmed on or
                ' after Beg. These rows are dated at Beg. Their pickup is before Beg, and so on or
                ' before End whenever Beg <= End. They therefore always land in '2) Service Fees'
                ' with CurrentDV 0, which brings a charge confirmed late into the period in which
                ' it was confirmed.
                Call Execute_SQL(strSQL, Report_Info)
                ' Product-cost counterpart of the late-confirmed fee row above. Same selection,
                ' same Beg dating, and the same result that CurrentDV is 0 whenever Beg <= End.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Product Costs'", "'**Orders'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, " & strBegDate & ", " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrder.SumPCost", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "tblOrder.SumPCost", "0") & " " & _
                        "FROM tblOrder WHERE " & _
                        "tblOrder.PickupDate < " & strBegDate & " AND tblOrder.PickedUp <> 0 AND tblOrder.ConfirmedDate >=" & strBegDate
                Call Execute_SQL(strSQL, Report_Info)
                ' Misc-charge counterpart of the two late-confirmed statements above. An order
                ' picked up before Beg and confirmed on or after Beg can add up to three rows
                ' through this group.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Misc Charges'", "'**Orders'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, " & strBegDate & ", " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrder.SumMiscCost", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "tblOrder.SumMiscCost", "0") & " " & _
                        "FROM tblOrder WHERE " & _
                        "tblOrder.PickupDate < " & strBegDate & " AND tblOrder.PickedUp <> 0 AND tblOrder.ConfirmedDate >=" & strBegDate
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                '*******************************************************************************************************************************
                'Calculate All Receipts for Each Grant
                frmWait.lblProgress.Text = "Calculating grants..."
                frmWait.Refresh()
                ' Grants lower what the agency owes, so Applied is negated. Example: a grant of 25
                ' against service fees is stored as -25 in PeriodReceiptDV, or in CurrentDV if the
                ' pickup falls after End and no later than today. There is one row per
                ' tblOrderDetGrant row with CostType 'Service Fee', so an order covered by two
                ' grants gives two rows, each carrying its GrantID.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, GrantID, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Grants for Fees'", "'**Grants'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, tblOrder.PickupDate, tblOrderDetGrant.GrantID, " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrderDetGrant.Applied * -1", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "tblOrderDetGrant.Applied * -1", "0") & " " & _
                        "FROM tblOrderDetGrant INNER JOIN tblOrder ON tblOrderDetGrant.OrderID = tblOrder.OrderID " & _
                        "WHERE tblOrder.PickedUp <> 0  AND tblOrder.PickupDate >= " & strBegDate & " AND tblOrderDetGrant.CostType = 'Service Fee'"
                Call Execute_SQL(strSQL, Report_Info)
                ' Same as above for grant rows with CostType 'Purchase Cost', filed as '2) Grants
                ' for Costs'. A grant row with any other CostType is picked up by neither of these
                ' two statements.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, GrantID, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Grants for Costs'", "'**Grants'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, tblOrder.PickupDate, tblOrderDetGrant.GrantID, " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrderDetGrant.Applied * -1", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "tblOrderDetGrant.Applied * -1", "0") & " " & _
                        "FROM tblOrderDetGrant INNER JOIN tblOrder ON tblOrderDetGrant.OrderID = tblOrder.OrderID " & _
                        "WHERE tblOrder.PickedUp <> 0  AND tblOrder.PickupDate >= " & strBegDate & " AND tblOrderDetGrant.CostType = 'Purchase Cost'"
                Call Execute_SQL(strSQL, Report_Info)
                ' Misc-charge grants come from tblOrderMiscGrant and have no CostType filter:
                ' every row for a qualifying order is taken and negated. After-period amounts are
                ' capped at today, as for the other grant statements.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, GrantID, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Grants for Misc Charges'", "'**Grants'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, tblOrder.PickupDate, tblOrderMiscGrant.GrantID, " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrderMiscGrant.Applied * -1", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "tblOrderMiscGrant.Applied * -1", "0") & " " & _
                        "FROM tblOrderMiscGrant INNER JOIN tblOrder ON tblOrderMiscGrant.OrderID = tblOrder.OrderID " & _
                        "WHERE tblOrder.PickedUp <> 0  AND tblOrder.PickupDate >= " & strBegDate
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                '*******************************************************************************************************************************
                'Calculate Newly Confirmed Receipts for Each Grant
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, GrantID, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Grants for Fees'", "'**Grants'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, " & strBegDate & ", tblOrderDetGrant.GrantID, " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrderDetGrant.Applied * -1", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "tblOrderDetGrant.Applied * -1", "0") & " " & _
                        "FROM tblOrderDetGrant INNER JOIN tblOrder ON tblOrderDetGrant.OrderID = tblOrder.OrderID " & _
                        "WHERE tblOrder.PickedUp <> 0  AND tblOrder.PickupDate < " & strBegDate & " AND tblOrder.ConfirmedDate >=" & strBegDate & " " & _
                            "AND tblOrderDetGrant.CostType = 'Service Fee'"
                ' Runs the service-fee grant row for orders picked up before Beg and confirmed on
                ' or after Beg, dated at Beg. It mirrors the late-confirmed charge rows, so a
                ' late-confirmed order's fee and its grant both enter the same period.
                Call Execute_SQL(strSQL, Report_Info)
                ' Purchase-cost grant counterpart for late-confirmed orders. Its selection matches
                ' the late-confirmed product-cost statement, so each cost row has its offsetting
                ' grant rows in the same period.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, GrantID, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Grants for Costs'", "'**Grants'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, " & strBegDate & ", tblOrderDetGrant.GrantID, " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrderDetGrant.Applied * -1", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "tblOrderDetGrant.Applied * -1", "0") & " " & _
                        "FROM tblOrderDetGrant INNER JOIN tblOrder ON tblOrderDetGrant.OrderID = tblOrder.OrderID " & _
                        "WHERE tblOrder.PickedUp <> 0  AND tblOrder.PickupDate < " & strBegDate & " AND tblOrder.ConfirmedDate >=" & strBegDate & " " & _
                            "AND tblOrderDetGrant.CostType = 'Purchase Cost'"
                Call Execute_SQL(strSQL, Report_Info)
                ' Misc grant counterpart for late-confirmed orders. Like the other misc grant
                ' statement, it takes every tblOrderMiscGrant row of the order.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, GrantID, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Grants for Misc Charges'", "'**Grants'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, " & strBegDate & ", tblOrderMiscGrant.GrantID, " & _
                        SQLIif("tblOrder.PickupDate <= " & strEndDate, "tblOrderMiscGrant.Applied * -1", "0") & ", " & _
                        SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "tblOrderMiscGrant.Applied * -1", "0") & " " & _
                        "FROM tblOrderMiscGrant INNER JOIN tblOrder ON tblOrderMiscGrant.OrderID = tblOrder.OrderID " & _
                        "WHERE tblOrder.PickedUp <> 0  AND tblOrder.PickupDate < " & strBegDate & " AND tblOrder.ConfirmedDate >=" & strBegDate
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                '*******************************************************************************************************************************
                'Calculate all payments
                frmWait.lblProgress.Text = "Calculating payments..."
                frmWait.Refresh()
                ' Payments are negated because they reduce the receivable. Whether a payment is
                ' included depends on the later of PayDate and the order's ConfirmedDate: a
                ' payment made before confirmation counts from the confirmation date. The category
                ' and amount split use PayDate alone. Example: a payment dated before Beg on an
                ' order confirmed inside the period is included, goes to '2) Payments' since
                ' PayDate <= End, and keeps PayDate as TransactionDate.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, AgencyID, " & _
                            "OrderID, TransactionDate, CheckNo, PeriodReceiptDV, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                        SQLIif("tblOrderPayments.PayDate <= " & strEndDate, "'2) Payments'", "'**Payments'") & ", tblOrder.AgencyID, " & _
                        "tblOrder.OrderID, tblOrderPayments.PayDate, tblOrderPayments.CheckNo, " & _
                        SQLIif("tblOrderPayments.PayDate <= " & strEndDate, "tblOrderPayments.Amount * -1", "0") & ", " & _
                        SQLIif("tblOrderPayments.PayDate > " & strEndDate & " AND tblOrderPayments.PayDate <= " & strTodayDate, "tblOrderPayments.Amount * -1", "0") & " " & _
                        "FROM tblOrderPayments INNER JOIN tblOrder ON tblOrderPayments.OrderID = tblOrder.OrderID " & _
                        "WHERE tblOrder.PickedUp <> 0 AND CASE WHEN tblOrderPayments.PayDate < tblOrder.ConfirmedDate THEN tblOrder.ConfirmedDate " & _
                                "ELSE tblOrderPayments.PayDate END >= " & strBegDate
                Call Execute_SQL(strSQL, Report_Info)
                frmWait.lblProgress.Text = "Loading the agencies' current AR balance..."
                frmWait.Refresh()
                ' Writes every agency's current balance from tblAgency as '**EndingBalance', dated
                ' at the end of today, whether or not the agency had activity. Because every
                ' agency has this row, each agency forms a group in the next two statements and
                ' gets beginning and ending rows even with no activity.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                          "TransactionDate, AgencyID, CurrentDV) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                         "'**EndingBalance', " & strTodayDate & ", tblAgency.AgencyID, tblAgency.Balance " & _
                         "FROM tblAgency "
                Call Execute_SQL(strSQL, Report_Info)
                frmWait.lblProgress.Text = "Subtracting amounts in current donor value to get the ending balance..."
                frmWait.Refresh()
                ' Ending balance at End, per agency: the '**EndingBalance' CurrentDV minus the
                ' CurrentDV of every other '**' row. Numbered rows fall into the inner CASE, which
                ' has no ELSE, so they give NULL and SUM skips them. Example: balance 500, a fee
                ' of 80 after End and a payment of -30 after End give 500 - 80 - (-30) = 450. All
                ' '**' rows must exist before this runs.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                          "TransactionDate, AgencyID, PeriodReceiptDV) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                         "'3) Ending Balance', " & strEndDate & ", tblInventoryReports.AgencyID, " & _
                         "SUM(CASE WHEN LEFT(RecordType,2) = '**' AND RecordType <> '**EndingBalance' THEN CurrentDV * -1 ELSE " & _
                                "CASE WHEN RecordType = '**EndingBalance' THEN CurrentDV END END) " & _
                         "FROM tblInventoryReports WHERE UserName = '" & strUserID & "' AND " & _
                             "RecordDescription = '" & strReportFile & "' " & _
                             "GROUP BY AgencyID "
                Call Execute_SQL(strSQL, Report_Info)
                frmWait.lblProgress.Text = "Calculating beginning balance..."
                frmWait.Refresh()
                ' Beginning balance works back from the ending row over numbered rows only. It
                ' adds '3) Ending Balance' and subtracts every other numbered row's
                ' PeriodReceiptDV. Example: ending 450, period fees 100, grants -20 and payments
                ' -60 give 450 - 100 + 20 + 60 = 430. INSERT ... SELECT reads the table before
                ' adding rows, so the new '1)' rows are not part of their own sum.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                             "TransactionDate, AgencyID, PeriodReceiptDV) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                         "'1) Beginning Balance', " & " " & strBegDate & ", tblInventoryReports.AgencyID, " & _
                         "SUM(CASE WHEN RecordType <> '3) Ending Balance' THEN PeriodReceiptDV * -1 ELSE PeriodReceiptDV END) " & _
                         "FROM tblInventoryReports WHERE (LEFT(RecordType, 2) <> '**') AND UserName = '" & strUserID & "' AND " & _
                             "RecordDescription = '" & strReportFile & "' " & _
                             "GROUP BY AgencyID "
                Call Execute_SQL(strSQL, Report_Info)

                '*******************************************************************************************************************************
                frmWait.Dispose()
            ' Inventory branch, built per warehouse and product. '1)' to '5)' hold period activity
            ' in the PeriodReceipt columns and '6)' and '0)' hold the derived balances. '**' rows
            ' hold activity after End in the Current columns, and '**EndingBalance' holds today's
            ' stock, from which the balance at End is worked back.
            Case "rptInventoryTransactionRecap.rpt", "rptInventoryTransactionRecap-XLS.rpt", "rptITRbyTransactionType.rpt", "rptITRbyTransactionDate.rpt", "rptInventoryMovement.rpt"
                Call Confirm_Workfile(Report_Info)
                ' Same user-only record selection as the receivable branch. It is set before any
                ' rows are written, so it is in place even if a later statement fails.
                Report_Info.AutoSQL = "{tblInventoryReports.UserName} = '" & Report_Info.UserID & "'"
                frmWait = New frmProgress
                frmWait.Text = strReportTitle
                frmWait.lblProgress.Text = "Building work file..."
                frmWait.Refresh()
                frmWait.ProgressBar1.Visible = False
                frmWait.Show()
                frmWait.lblProgress.Text = "Clearing work file..."
                frmWait.Refresh()
                'Clear the report work file
                strSQL = "DELETE FROM tblInventoryReports WHERE UserName  = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Establish Beg and End Dates
                strBegDate = SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False)
                ' The date bounds match the receivable branch: midnight of Beg, 23:59:59 of End,
                ' and 23:59:59 today. The later two are wrapped in CONVERT style 102.
                strEndDate = "CONVERT(DATETIME, " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 23:59:59"), True) & ", 102)"
                strTodayDate = "CONVERT(DATETIME, " & SQLDate(CDate(Today & " 23:59:59"), True) & ", 102)"
                PickupDate = False
                ' CBool accepts values such as "True", "False" or numeric text. A parameter text
                ' it cannot convert raises an exception here, before any distribution rows are
                ' built.
                If CBool(Parse_Parameter(Report_Info, "PickupDate")) Then
                    PickupDate = True
                End If
                '*******************************************************************************************************************************
                'Calculate All Receipts
                frmWait.lblProgress.Text = "Calculating receipts for the period..."
                frmWait.Refresh()
                ' Receipts and debit memos with a nonzero quantity received on or after Beg,
                ' grouped per log, warehouse, product and received date. "SUM " & SQLIif(...) is
                ' valid SQL because SQLIif wraps its CASE in parentheses. Value is quantity ×
                ' DonorValue when UseDVPerPound = 0, otherwise weight × DVPerPound. Example: 10
                ' cases at 3 give 30; 120 lb at 0.5 gives 60. Lines received after End go to
                ' '**Receipts' in the Current columns.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                            "TransactionDate, LogID, WarehouseID, ProductID, PeriodReceiptQty, " & _
                            "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                                SQLIif("tblLogDet.ReceivedDate <= " & strEndDate, "'1) Total Receipts'", "'**Receipts'") & ", tblLogDet.ReceivedDate, tblLog.LogID, " & _
                            "tblLog.WarehouseID, tblLogDet.ProductID, SUM " & _
                            SQLIif("tblLogDet.ReceivedDate <= " & strEndDate, "tblLogDet.QuantityReceived", "0") & ", SUM " & _
                            SQLIif("tblLogDet.ReceivedDate <= " & strEndDate, "tblLogDet.ReceivedWeight", "0") & ", SUM " & _
                            SQLIif("tblLogDet.ReceivedDate <= " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 THEN tblLogDet.QuantityReceived * tblLogDet.DonorValue " & _
                                                                "ELSE tblLogDet.ReceivedWeight * tblLogDet.DVPerPound END", "0") & ", SUM " & _
                            SQLIif("tblLogDet.ReceivedDate > " & strEndDate, "tblLogDet.QuantityReceived", "0") & ", SUM " & _
                            SQLIif("tblLogDet.ReceivedDate > " & strEndDate, "tblLogDet.ReceivedWeight", "0") & ", SUM " & _
                            SQLIif("tblLogDet.ReceivedDate > " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 THEN tblLogDet.QuantityReceived * tblLogDet.DonorValue " & _
                                                                "ELSE tblLogDet.ReceivedWeight * tblLogDet.DVPerPound END", "0") & " " & _
                        "FROM tblLog INNER JOIN tblLogDet ON tblLog.LogID = tblLogDet.LogID INNER JOIN " & _
                        "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                        "WHERE tblLogDet.ReceivedDate >= " & strBegDate & " AND tblLogDet.QuantityReceived <> 0 AND " & _
                        "(tblLog.LogType = 'Receipt' OR tblLog.LogType = 'DebitMemo') GROUP BY tblLog.LogID, tblLog.WarehouseID, tblLogDet.ProductID, tblLogDet.ReceivedDate "
                Call Execute_SQL(strSQL, Report_Info)
                frmWait.lblProgress.Text = "Calculating changes to quantities received for the period..."
                frmWait.Refresh()
                'Add Positive and Negative Adjustments on the normal transdate
                'for Adjustments that occured on or before the end date
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                            "TransactionDate, LogID, LogAdjustID, WarehouseID, ProductID, PeriodReceiptQty, " & _
                            "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                            SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "'3) Total Positive Adjustments'", "'**+Adjusts'") & ", tblLogAdjust.Transdate, tblLogAdjust.LogID, " & _
                            "tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, tblLogAdjust.ProductID, SUM " & _
                            SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                            SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                            SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                                                 "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & ", " & _
                        "SUM(0), SUM(0), SUM(0) FROM tblLogAdjust " & _
                        "INNER JOIN tblLogDet ON tblLogAdjust.LogID = tblLogDet.LogID AND tblLogAdjust.ProductID " & _
                        "= tblLogDet.ProductID AND tblLogAdjust.ProductCatID = tblLogDet.ProductCatID INNER JOIN " & _
                        "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                        "WHERE tblLogAdjust.TransDate >= " & strBegDate & " AND tblLogDet.ReceivedDate < " & strBegDate & "AND AdjReasonID = '99' AND " & _
                        "tblLogAdjust.AdjQty >= 0 " & _
                        "GROUP BY tblLogAdjust.LogID, tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, " & _
                            "tblLogAdjust.ProductID, tblLogAdjust.Transdate"
                ' Runs the positive half of the reason '99' adjustments. These are adjustments
                ' dated on or after Beg against receipt lines received before Beg, joined to their
                ' tblLogDet line on log, product and category for pricing. AdjQty >= 0, so
                ' zero-quantity rows fall here. Those dated after End become '**+Adjusts' with all
                ' three Current sums set to 0, so they add nothing to the ending-balance
                ' arithmetic.
                Call Execute_SQL(strSQL, Report_Info)
                ' Negative half of the same reason '99' adjustments (AdjQty < 0), filed as '4)
                ' Total Negative Adjustments'. Together with the statement above, the conditions
                ' >= 0 and < 0 split each qualifying row into exactly one of the two statements.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                            "TransactionDate, LogID, LogAdjustID, WarehouseID, ProductID, PeriodReceiptQty, " & _
                            "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                        "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                            SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "'4) Total Negative Adjustments'", "'**-Adjusts'") & ", tblLogAdjust.Transdate, tblLogAdjust.LogID, " & _
                            "tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, tblLogAdjust.ProductID, SUM " & _
                            SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                            SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                            SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 THEN tblLogAdjust.AdjQty * " & _
                                "tblLogDet.DonorValue " & _
                                   "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & ", SUM(0), SUM(0), " & _
                            "SUM(0) FROM tblLogAdjust " & _
                        "INNER JOIN tblLogDet ON tblLogAdjust.LogID = tblLogDet.LogID " & _
                        "AND tblLogAdjust.ProductID = tblLogDet.ProductID " & _
                        "AND tblLogAdjust.ProductCatID = tblLogDet.ProductCatID INNER JOIN " & _
                        "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                        "WHERE tblLogAdjust.TransDate >= " & strBegDate & " AND tblLogDet.ReceivedDate < " & strBegDate & _
                            "AND AdjReasonID = '99' AND tblLogAdjust.AdjQty < 0 " & _
                            "GROUP BY tblLogAdjust.LogID, tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, " & _
                            "tblLogAdjust.ProductID, tblLogAdjust.Transdate"
                Call Execute_SQL(strSQL, Report_Info)
                frmWait.lblProgress.Text = "Calculating changes made after the period to receipts in period..."
                frmWait.Refresh()
                'Add Positive and Negative Adjustments that occured after the end date
                '   to all receipts in the period
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                            "TransactionDate, LogID, LogAdjustID, WarehouseID, ProductID, PeriodReceiptQty, " & _
                            "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                            "'1) Total Receipts' , tblLogAdjust.Transdate, tblLogAdjust.LogID, tblLogAdjust.LogAdjustID, " & _
                            "tblLogAdjust.WarehouseID, tblLogAdjust.ProductID, SUM(tblLogAdjust.AdjQty * -1), " & _
                            "SUM(tblLogAdjust.AdjWeight) * -1, SUM(CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                            "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue ELSE tblLogAdjust.AdjWeight * " & _
                                "tblLogDet.DVPerPound END) * -1, " & _
                            "SUM(0), SUM(0), SUM(0) " & _
                         "FROM tblLogAdjust INNER JOIN tblLogDet " & _
                         "ON tblLogAdjust.LogID = tblLogDet.LogID AND tblLogAdjust.ProductID = tblLogDet.ProductID " & _
                         "AND tblLogAdjust.ProductCatID = tblLogDet.ProductCatID INNER JOIN " & _
                         "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                         "WHERE " & _
                            "(tblLogDet.ReceivedDate >= " & strBegDate & " AND tblLogDet.ReceivedDate <= " & strEndDate & " AND tblLogAdjust.TransDate >= " & strEndDate & ") AND " & _
                            "AdjReasonID = '99' " & _
                         "GROUP BY tblLogAdjust.LogID, tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, " & _
                            "tblLogAdjust.ProductID, tblLogAdjust.Transdate"
                ' Runs the first of a pair for receipt lines received inside the period that have
                ' reason '99' adjustments on or after End. It writes a '1) Total Receipts' row
                ' with quantity, weight and value negated, which offsets the adjustment inside the
                ' period receipts total. Example: an adjustment of +4 after End adds -4 to the
                ' period receipts.
                Call Execute_SQL(strSQL, Report_Info)
                ' Second half of the pair, with the same WHERE clause so both halves always cover
                ' the same adjustments. The adjustment goes unnegated into the Current columns as
                ' '**Receipts', so the ending-balance step takes it off today's stock. Example: +4
                ' after End gives CurrentQty 4, and the ending quantity is today's minus 4.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                            "TransactionDate, LogID, LogAdjustID, WarehouseID, ProductID, PeriodReceiptQty, " & _
                            "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                            "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                            "'**Receipts' , tblLogAdjust.Transdate, tblLogAdjust.LogID, tblLogAdjust.LogAdjustID, " & _
                            "tblLogAdjust.WarehouseID, tblLogAdjust.ProductID, SUM(0), " & _
                            "SUM(0), SUM(0), SUM(tblLogAdjust.AdjQty), " & _
                            "SUM(tblLogAdjust.AdjWeight), SUM(CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                            "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END) " & _
                         "FROM tblLogAdjust INNER JOIN tblLogDet " & _
                         "ON tblLogAdjust.LogID = tblLogDet.LogID AND tblLogAdjust.ProductID = tblLogDet.ProductID " & _
                         "AND tblLogAdjust.ProductCatID = tblLogDet.ProductCatID INNER JOIN " & _
                         "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                         "WHERE (tblLogDet.ReceivedDate >= " & strBegDate & " AND tblLogDet.ReceivedDate <= " & strEndDate & " AND tblLogAdjust.TransDate >= " & strEndDate & ") AND " & _
                            "AdjReasonID = '99' " & _
                         "GROUP BY tblLogAdjust.LogID, tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, " & _
                            "tblLogAdjust.ProductID, tblLogAdjust.Transdate"
                Call Execute_SQL(strSQL, Report_Info)
                'Add Positive and Negative Adjustment Receipts Made After the Report Period
                '   to Receipts from Before the Report Period
                frmWait.lblProgress.Text = "Calculating changes made after the period to receipts before the period..."
                frmWait.Refresh()
                ' Receipt lines received before Beg with reason '99' adjustments on or after End.
                ' Only Current columns are filled, so the adjustment shifts the ending balance
                ' back from today but adds nothing to any period category.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                            "TransactionDate, LogID, LogAdjustID, WarehouseID, ProductID, PeriodReceiptQty, " & _
                            "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                            "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                            "'**Receipts' , tblLogAdjust.Transdate, tblLogAdjust.LogID, tblLogAdjust.LogAdjustID, " & _
                            "tblLogAdjust.WarehouseID, tblLogAdjust.ProductID, SUM(0), " & _
                            "SUM(0), SUM(0), SUM(tblLogAdjust.AdjQty), " & _
                            "SUM(tblLogAdjust.AdjWeight), SUM(CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                            "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END) " & _
                         "FROM tblLogAdjust INNER JOIN tblLogDet " & _
                         "ON tblLogAdjust.LogID = tblLogDet.LogID AND tblLogAdjust.ProductID = tblLogDet.ProductID " & _
                         "AND tblLogAdjust.ProductCatID = tblLogDet.ProductCatID INNER JOIN " & _
                         "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                         "WHERE (tblLogDet.ReceivedDate < " & strBegDate & " AND tblLogAdjust.TransDate >= " & strEndDate & ") AND " & _
                            "AdjReasonID = '99' " & _
                         "GROUP BY tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, " & _
                            "tblLogAdjust.ProductID, tblLogAdjust.Transdate, tblLogAdjust.LogID"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                '*******************************************************************************************************************************
                'Calculate All Distributions
                frmWait.lblProgress.Text = "Calculating orders for the period..."
                frmWait.Refresh()
                ' Distributions are negated so they subtract from stock. Example: 12 units shipped
                ' gives -12. The PickupDate flag chooses which order date decides the period.
                ' Orders dated after End go to '**Orders' in the Current columns when dated no
                ' later than today. An order dated after today still gets a '**Orders' row, but
                ' with zeros in both groups.
                If PickupDate Then
                    ' Pickup-date variant. Its column list leaves out TransactionDate and OrderID,
                    ' so these rows carry neither value, and only orders with a PickupDate on or
                    ' after Beg are read.
                    strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                          "WarehouseID, ProductID, PeriodReceiptQty, " & _
                              "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                          "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                           SQLIif("tblOrder.PickupDate <= " & strEndDate, "'2) Total Distributions'", "'**Orders'") & ", tblOrder.WarehouseID, " & _
                                "qryOrderDetULog.ProductID, " & _
                                SQLIif("tblOrder.PickupDate <= " & strEndDate, "qryOrderDetULog.SumQuantity", "0") & " * -1, " & _
                                SQLIif("tblOrder.PickupDate <= " & strEndDate, "qryOrderDetULog.SumWeight", "0") & " * -1, " & _
                                SQLIif("tblOrder.PickupDate <= " & strEndDate, "qryOrderDetULog.TotalDonorValue", "0") & " * -1, " & _
                                SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "qryOrderDetULog.SumQuantity", "0") & " * -1, " & _
                                SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "qryOrderDetULog.SumWeight", "0") & " * -1, " & _
                                SQLIif("tblOrder.PickupDate > " & strEndDate & " AND tblOrder.PickupDate <= " & strTodayDate, "qryOrderDetULog.TotalDonorValue", "0") & " * -1 " & _
                               "FROM qryOrderDetULog INNER JOIN tblOrder ON qryOrderDetULog.OrderID = tblOrder.OrderID " & _
                               "WHERE tblOrder.PickupDate >= " & strBegDate & " AND tblOrder.PickedUp <> 0 "
                Else
                    ' Confirmation-date variant. It records ConfirmedDate as TransactionDate and
                    ' keeps OrderID, and only reads orders confirmed on or after Beg that are also
                    ' marked picked up.
                    strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                          "TransactionDate, OrderID, WarehouseID, ProductID, PeriodReceiptQty, " & _
                              "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                          "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                          SQLIif("tblOrder.ConfirmedDate <= " & strEndDate, "'2) Total Distributions'", "'**Orders'") & ", tblOrder.ConfirmedDate, tblOrder.OrderID, tblOrder.WarehouseID, " & _
                                "qryOrderDetULog.ProductID, " & _
                                SQLIif("tblOrder.ConfirmedDate <= " & strEndDate, "qryOrderDetULog.SumQuantity", "0") & " * -1, " & _
                                SQLIif("tblOrder.ConfirmedDate <= " & strEndDate, "qryOrderDetULog.SumWeight", "0") & " * -1, " & _
                                SQLIif("tblOrder.ConfirmedDate <= " & strEndDate, "qryOrderDetULog.TotalDonorValue", "0") & " * -1, " & _
                                  SQLIif("tblOrder.ConfirmedDate > " & strEndDate & " AND tblOrder.ConfirmedDate <= " & strTodayDate, "qryOrderDetULog.SumQuantity", "0") & " * -1, " & _
                                SQLIif("tblOrder.ConfirmedDate > " & strEndDate & " AND tblOrder.ConfirmedDate <= " & strTodayDate, "qryOrderDetULog.SumWeight", "0") & " * -1, " & _
                                SQLIif("tblOrder.ConfirmedDate > " & strEndDate & " AND tblOrder.ConfirmedDate <= " & strTodayDate, "qryOrderDetULog.TotalDonorValue", "0") & " * -1 " & _
                               "FROM qryOrderDetULog INNER JOIN tblOrder ON qryOrderDetULog.OrderID = tblOrder.OrderID " & _
                               "WHERE tblOrder.ConfirmedDate >= " & strBegDate & " AND tblOrder.PickedUp <> 0 "
                End If
                Call Execute_SQL(strSQL, Report_Info)
                frmWait.lblProgress.Text = "Calculating adjustments after the period to orders in the period..."
                frmWait.Refresh()
                'Include orders that have undergone Change Orders where the two adjustments
                'were on if the changes were on or before the period end date
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                          "TransactionDate, OrderDetAuditID, WarehouseID, ProductID, PeriodReceiptQty, " & _
                              "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                          "SELECT '" & strUserID & "', '" & strReportFile & "', '**Orders', " & _
                          "tblOrderDetAudit.ChangeDate, tblOrderDetAudit.OrderDetAuditID, tblOrder.WarehouseID, " & _
                                "tblOrderDet.ProductID, 0, " & _
                                "0, 0, SUM(tblOrderDetAudit.QuantityBefore - tblOrderDetAudit.QuantityAfter), " & _
                                "SUM(tblOrderDetAudit.SumWeightBefore - tblOrderDetAudit.SumWeightAfter), " & _
                                "SUM((tblOrderDetAudit.SumPCostBefore - tblOrderDetAudit.SumPCostAfter) + " & _
                                "(tblOrderDetAudit.SumSFeeBefore - tblOrderDetAudit.SumSFeeAfter)) " & _
                          "FROM tblOrderDetAudit INNER JOIN tblOrderDet " & _
                          "ON tblOrderDetAudit.OrderDetID = tblOrderDet.OrderDetID INNER JOIN " & _
                          "tblOrder ON tblOrder.OrderID = tblOrderDet.OrderID " & _
                          "WHERE tblOrderDetAudit.ChangeDate > " & strEndDate & " AND tblOrder.ConfirmedDate <= " & strEndDate & " " & _
                          "AND tblOrderDetAudit.AfterConfirmed <> 0  " & _
                          "GROUP BY tblOrderDetAudit.OrderDetAuditID, tblOrder.WarehouseID, tblOrderDet.ProductID, tblOrderDetAudit.ChangeDate"
                ' Runs the change-order statement for audit rows changed after End on orders
                ' confirmed by End and flagged AfterConfirmed. These go to '**Orders' with Current
                ' values equal to Before minus After. The value is the drop in product cost plus
                ' service fee, not donor value. Example: a line cut from 10 to 6 after End gives
                ' CurrentQty +4, so the ending balance is today's stock minus the 4 that came
                ' back.
                Call Execute_SQL(strSQL, Report_Info)
                frmWait.lblProgress.Text = "Calculating order adjustments with the period..."
                'Include orders that have been confirmed on or before the period
                'and have undergone Change Orders where the two adjustments
                'are both on or after the beginning of the report period
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, " & _
                          "TransactionDate, OrderDetAuditID, WarehouseID, ProductID, PeriodReceiptQty, " & _
                              "PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, CurrentDV) " & _
                          "SELECT '" & strUserID & "', '" & strReportFile & "', '2) Total Distributions', " & _
                          "tblOrderDetAudit.ChangeDate, tblOrderDetAudit.OrderDetAuditID, tblOrder.WarehouseID, " & _
                                "tblOrderDet.ProductID, SUM " & _
                                    SQLIif("tblOrder.ConfirmedDate < " & strBegDate, "tblOrderDetAudit.QuantityBefore - tblOrderDetAudit.QuantityAfter", "(tblOrderDetAudit.QuantityBefore - tblOrderDetAudit.QuantityAfter) * -1") & ", SUM " & _
                                    SQLIif("tblOrder.ConfirmedDate < " & strBegDate, "tblOrderDetAudit.SumWeightBefore - tblOrderDetAudit.SumWeightAfter", "(tblOrderDetAudit.SumWeightBefore - tblOrderDetAudit.SumWeightAfter) * -1") & ", SUM " & _
                                    SQLIif("tblOrder.ConfirmedDate < " & strBegDate, "(tblOrderDetAudit.SumPCostBefore - tblOrderDetAudit.SumPCostAfter) + " & _
                                        "(tblOrderDetAudit.SumSFeeBefore - tblOrderDetAudit.SumSFeeAfter)", "((tblOrderDetAudit.SumPCostBefore - tblOrderDetAudit.SumPCostAfter) + " & _
                                        "(tblOrderDetAudit.SumSFeeBefore - tblOrderDetAudit.SumSFeeAfter)) * -1") & ", 0,0, 0 " & _
                          "FROM tblOrderDetAudit INNER JOIN tblOrderDet " & _
                          "ON tblOrderDetAudit.OrderDetID = tblOrderDet.OrderDetID INNER JOIN " & _
                          "tblOrder ON tblOrder.OrderID = tblOrderDet.OrderID " & _
                          "WHERE ((tblOrderDetAudit.ChangeDate > " & strEndDate & " AND tblOrder.ConfirmedDate > " & strBegDate & " AND tblOrder.ConfirmedDate <= " & strEndDate & ") OR " & _
                                 "      (tblOrderDetAudit.ChangeDate > " & strBegDate & " AND tblOrderDetAudit.ChangeDate <= " & strEndDate & " AND tblOrder.ConfirmedDate <= " & strBegDate & ")) " & _
                          " AND tblOrderDetAudit.AfterConfirmed <> 0  " & _
                          "GROUP BY tblOrderDetAudit.OrderDetAuditID, tblOrder.WarehouseID, tblOrderDet.ProductID, tblOrderDetAudit.ChangeDate"
                ' Runs the change-order statement that files audit changes under '2) Total
                ' Distributions', with the Current columns set to 0. For orders confirmed before
                ' Beg, Before minus After is kept as is; otherwise it is negated. Example: a line
                ' on an order confirmed before Beg cut from 10 to 6 adds +4, which shrinks the
                ' negative distributions total by 4.
                Call Execute_SQL(strSQL, Report_Info)

                '*******************************************************************************************************************************
                'Calculate Positive Adjustments
                frmWait.lblProgress.Text = "Calculating positive adjusments for the period..."
                frmWait.Refresh()
                ' Ordinary positive adjustments (AdjQty > 0) dated on or after Beg. The
                ' transfer/transform reasons, reason '99' and the two memo reasons are excluded,
                ' because other statements handle them. Unlike the reason '99' statements,
                ' adjustments after End here carry real Current values as '**+Adjusts', so they do
                ' shift the ending balance. One row per LogAdjustID.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, TransactionDate, LogAdjustID, " & _
                           "WarehouseID, ProductID, PeriodReceiptQty, PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, " & _
                           "CurrentDV) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                         SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "'3) Total Positive Adjustments'", "'**+Adjusts'") & ", tblLogAdjust.Transdate, tblLogAdjust.LogAdjustID, " & _
                             "tblLogAdjust.WarehouseID, tblLogAdjust.ProductID, SUM " & _
                             SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                             SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                             SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                                "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                      "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & ", SUM " & _
                             SQLIif("tblLogAdjust.Transdate > " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                             SQLIif("tblLogAdjust.Transdate > " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                             SQLIif("tblLogAdjust.Transdate > " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                             "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                   "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & " " & _
                        "FROM tblLogAdjust INNER JOIN tblLogDet " & _
                        "ON tblLogAdjust.LogID = tblLogDet.LogID AND " & _
                        "tblLogAdjust.ProductID = tblLogDet.ProductID AND tblLogAdjust.ProductCatID = tblLogDet.ProductCatID INNER JOIN " & _
                        "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                        "WHERE tblLogAdjust.TransDate >= " & strBegDate & " AND (tblLogAdjust.AdjQty > 0) AND " & _
                            "tblLogAdjust.AdjReasonID <> '**In**' AND tblLogAdjust.AdjReasonID <> '**Out**' AND " & _
                            "tblLogAdjust.AdjReasonID <> '**TIn**' AND tblLogAdjust.AdjReasonID <> '**TOut**' AND " & _
                            "AdjReasonID <> '99' AND AdjReasonID <> '**CreditMemo**' AND AdjReasonID <> '**DebitMemo**' " & _
                        "GROUP BY tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, " & _
                            "tblLogAdjust.ProductID, tblLogAdjust.Transdate"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate Negative Adjustments
                frmWait.lblProgress.Text = "Calculating negative adjustments for the period..."
                frmWait.Refresh()
                ' Negative counterpart (AdjQty < 0) under '4) Total Negative Adjustments' or
                ' '**-Adjusts', with the same reason exclusions. Quantities keep their negative
                ' sign, so the beginning-balance step, which subtracts them, adds them back.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, TransactionDate, LogAdjustID, " & _
                             "WarehouseID, ProductID, PeriodReceiptQty, PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, " & _
                             "CurrentDV) " & _
                            "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                                  SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "'4) Total Negative Adjustments'", "'**-Adjusts'") & ", tblLogAdjust.Transdate, tblLogAdjust.LogAdjustID, " & _
                                "tblLogAdjust.WarehouseID, tblLogAdjust.ProductID, SUM " & _
                                SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                                  "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                      "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate > " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate > " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate > " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                                  "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                      "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & " " & _
                            "FROM tblLogAdjust INNER JOIN tblLogDet " & _
                            "ON tblLogAdjust.LogID = tblLogDet.LogID AND " & _
                            "tblLogAdjust.ProductID = tblLogDet.ProductID AND tblLogAdjust.ProductCatID = tblLogDet.ProductCatID INNER JOIN " & _
                            "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                            "WHERE tblLogAdjust.TransDate >= " & strBegDate & " AND (tblLogAdjust.AdjQty < 0) AND " & _
                                "tblLogAdjust.AdjReasonID <> '**In**' AND tblLogAdjust.AdjReasonID <> '**Out**' AND " & _
                                "tblLogAdjust.AdjReasonID <> '**TIn**' AND tblLogAdjust.AdjReasonID <> '**TOut**' AND " & _
                                "AdjReasonID <> '99' AND AdjReasonID <> '**CreditMemo**'  AND AdjReasonID <> '**DebitMemo**' " & _
                            "GROUP BY tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, " & _
                                "tblLogAdjust.ProductID, tblLogAdjust.TransDate"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate Weight Only Adjustments
                frmWait.lblProgress.Text = "Calculating weight only adjustments for the period..."
                frmWait.Refresh()
                ' Weight-only adjustments: AdjQty = 0 with a nonzero weight. They are always filed
                ' as '4) Total Negative Adjustments' or '**-Adjusts', whichever way the weight
                ' moved. The value CASE gives 0 for products priced per unit, since it multiplies
                ' AdjQty. Example: +5 lb of a per-pound product at 0.5 adds 2.5 to PeriodReceiptDV
                ' under the negative category.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, TransactionDate, LogAdjustID, " & _
                             "WarehouseID, ProductID, PeriodReceiptQty, PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, " & _
                             "CurrentDV) " & _
                            "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                                  SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "'4) Total Negative Adjustments'", "'**-Adjusts'") & ", tblLogAdjust.Transdate, tblLogAdjust.LogAdjustID, " & _
                                "tblLogAdjust.WarehouseID, tblLogAdjust.ProductID, SUM " & _
                                SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                                  "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                      "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate > " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate > " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                                SQLIif("tblLogAdjust.Transdate > " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                                  "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                      "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & " " & _
                            "FROM tblLogAdjust INNER JOIN tblLogDet " & _
                            "ON tblLogAdjust.LogID = tblLogDet.LogID AND " & _
                            "tblLogAdjust.ProductID = tblLogDet.ProductID AND tblLogAdjust.ProductCatID = tblLogDet.ProductCatID INNER JOIN " & _
                            "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                            "WHERE tblLogAdjust.TransDate >= " & strBegDate & " AND (tblLogAdjust.AdjQty = 0) AND (tblLogAdjust.AdjWeight <> 0) AND " & _
                                "tblLogAdjust.AdjReasonID <> '**In**' AND tblLogAdjust.AdjReasonID <> '**Out**' AND " & _
                                "tblLogAdjust.AdjReasonID <> '**TIn**' AND tblLogAdjust.AdjReasonID <> '**TOut**' AND " & _
                                "AdjReasonID <> '99' AND AdjReasonID <> '**CreditMemo**'  AND AdjReasonID <> '**DebitMemo**' " & _
                            "GROUP BY tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, " & _
                                "tblLogAdjust.ProductID, tblLogAdjust.TransDate"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate Transfers and Transforms
                frmWait.lblProgress.Text = "Calculating transfers and transforms for the period..."
                frmWait.Refresh()
                ' Adjustments with the four transfer/transform reasons, with a nonzero quantity or
                ' weight. Signs are kept, so inbound and outbound movements net within '5) Total
                ' Transfers/Transforms In/Out'. These are exactly the reasons the three statements
                ' above exclude, so no adjustment is counted in both places.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, TransactionDate, LogAdjustID, " & _
                             "WarehouseID, ProductID, PeriodReceiptQty, PeriodReceiptLBS, PeriodReceiptDV, CurrentQty, CurrentLBS, " & _
                             "CurrentDV) " & _
                            "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                           SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "'5) Total Transfers/Transforms In/Out'", "'**IOAdjusts'") & ", tblLogAdjust.Transdate, tblLogAdjust.LogAdjustID, " & _
                                "tblLogAdjust.WarehouseID, tblLogAdjust.ProductID, SUM " & _
                                    SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                                    SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                                    SQLIif("tblLogAdjust.Transdate <= " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                                    "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                          "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & ", SUM " & _
                                    SQLIif("tblLogAdjust.Transdate > " & strEndDate, "tblLogAdjust.AdjQty", "0") & ", SUM " & _
                                    SQLIif("tblLogAdjust.Transdate > " & strEndDate, "tblLogAdjust.AdjWeight", "0") & ", SUM " & _
                                    SQLIif("tblLogAdjust.Transdate > " & strEndDate, "CASE WHEN tblProductCat.UseDVPerPound = 0 " & _
                                    "THEN tblLogAdjust.AdjQty * tblLogDet.DonorValue " & _
                                          "ELSE tblLogAdjust.AdjWeight * tblLogDet.DVPerPound END", "0") & " " & _
                            "FROM tblLogAdjust INNER JOIN tblLogDet " & _
                            "ON tblLogAdjust.LogID = tblLogDet.LogID AND " & _
                            "tblLogAdjust.ProductID = tblLogDet.ProductID AND tblLogAdjust.ProductCatID = tblLogDet.ProductCatID INNER JOIN " & _
                            "tblProductCat ON tblProductCat.ProductCatID = tblLogDet.ProductCatID " & _
                            "WHERE tblLogAdjust.TransDate >= " & strBegDate & " AND (tblLogAdjust.AdjQty <> 0 OR tblLogAdjust.AdjWeight <> 0)  AND " & _
                                "(tblLogAdjust.AdjReasonID = '**In**' OR tblLogAdjust.AdjReasonID = '**Out**' " & _
                                " OR tblLogAdjust.AdjReasonID = '**TIn**' OR tblLogAdjust.AdjReasonID = '**TOut**') " & _
                            "GROUP BY tblLogAdjust.LogAdjustID, tblLogAdjust.WarehouseID, " & _
                                "tblLogAdjust.ProductID, tblLogAdjust.TransDate"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate Inventory as of Today
                frmWait.lblProgress.Text = "Calculating inventory as of today..."
                frmWait.Refresh()
                ' Today's stock per warehouse and product: unpicked tblLogDetDet units (PickedUp
                ' IS NULL) on 'Receipt' logs. Weight is quantity × unit weight. Per-pound value is
                ' that weight × DVPerPound. Example: 8 units of 2.5 lb at 0.4 per pound give 20 lb
                ' and a value of 8. These rows have no date and feed only the ending-balance step.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, ProductID, CurrentQty, " & _
                                                    "CurrentLBS, CurrentDV) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', '**EndingBalance', " & _
                                "tblLog.WarehouseID, tblLogDet.ProductID, " & _
                                "SUM(tblLogDetDet.Quantity) AS CurrentQty, SUM(tblLogDetDet.Quantity * tblLogDetDet.Weight) AS CurrentWeight, " & _
                                "SUM(CASE WHEN tblProductCat.UseDVPerPound = 0 THEN tblLogDetDet.Quantity * tblLogDet.DonorValue " & _
                                    "ELSE (tblLogDetDet.Weight * tblLogDetDet.Quantity) * tblLogDet.DVPerPound END) AS CurrentDV " & _
                         "FROM tblLog INNER JOIN tblLogDet ON tblLog.LogID = tblLogDet.LogID INNER JOIN " & _
                         "tblLogDetDet ON tblLogDet.LogID = tblLogDetDet.LogID AND tblLogDet.ProductID = " & _
                                "tblLogDetDet.ProductID AND tblLogDet.ProductCatID = tblLogDetDet.ProductCatID " & _
                                "INNER JOIN tblProductCat ON tblProductCat.ProductCatID = tblLogDetDet.ProductCatID " & _
                         "WHERE tblLogDetDet.PickedUp IS NULL AND tblLog.LogType = 'Receipt' " & _
                                "GROUP BY tblLog.WarehouseID, tblLogDet.ProductID"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Add Net Receipts Per Ending Period
                '   for All Products Who Had Any Receipts, Adjustments, or Distributions
                frmWait.lblProgress.Text = "Calculating ending balances for the period..."
                frmWait.Refresh()
                ' Ending balance at End: today's stock minus every other row's Current values for
                ' this user and report. Numbered rows carry 0 there and change nothing. Example:
                ' 100 on hand, 20 received after End (+20) and 15 shipped after End (-15) give 100
                ' - 20 + 15 = 95. This must follow every statement that fills the Current columns.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, " & _
                                "ProductID, PeriodReceiptQty, " & _
                                "PeriodReceiptLBS, PeriodReceiptDV) " & _
                            "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                             "'6) Total Ending Balance', tblInventoryReports.WarehouseID, tblInventoryReports.ProductID, " & _
                                "SUM(CASE WHEN RecordType = '**EndingBalance' THEN CurrentQty ELSE CurrentQty * -1 END), " & _
                               "SUM(CASE WHEN RecordType = '**EndingBalance' THEN CurrentLBS ELSE CurrentLBS * -1 END), " & _
                                "SUM(CASE WHEN RecordType = '**EndingBalance' THEN CurrentDV ELSE CurrentDV * -1 END) " & _
                               "FROM tblInventoryReports WHERE UserName = '" & strUserID & "' AND " & _
                               "RecordDescription = '" & strReportFile & "' " & _
                               "GROUP BY WarehouseID, ProductID"
                Call Execute_SQL(strSQL, Report_Info)
                frmWait.lblProgress.Text = "Calculating beginning balance for the period..."
                frmWait.Refresh()
                ' Beginning balance: the '6)' row minus the PeriodReceipt values of all other
                ' rows, including the negative distributions and adjustments. Example: ending 95,
                ' receipts 40, distributions -30, negative adjustments -5 and no transfers give 95
                ' - 40 + 30 + 5 = 90. This must run after the '6)' rows exist and before the
                ' filler rows below.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, " & _
                             "ProductID, PeriodReceiptQty, " & _
                             "PeriodReceiptLBS, PeriodReceiptDV) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', " & _
                         "'0) Beginning Balance', tblInventoryReports.WarehouseID, tblInventoryReports.ProductID, " & _
                          "SUM(CASE WHEN Left(RecordType,2) = '6)' THEN PeriodReceiptQty ELSE " & _
                                "PeriodReceiptQty * -1 END), SUM(CASE WHEN " & _
                          "Left(RecordType,2) = '6)' THEN PeriodReceiptLBS ELSE PeriodReceiptLBS * -1 END), " & _
                          "SUM(CASE WHEN Left(RecordType,2) = '6)' THEN PeriodReceiptDV ELSE " & _
                                "PeriodReceiptDV * -1 END) FROM tblInventoryReports WHERE UserName = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "' " & _
                          "GROUP BY WarehouseID, ProductID"
                Call Execute_SQL(strSQL, Report_Info)
                'Add recordtypes 1-6 for all products to show inventories with no activity
                '*******************************************************************************************************************************
                frmWait.lblProgress.Text = "Calculating no activity inventory for the period..."
                frmWait.Refresh()
                ' Adds an empty '1) Total Receipts' row, holding only the warehouse and product
                ' keys, for each distinct pair in this user's rows of this report. Every product
                ' then shows each category even with no activity. These rows run after both balance
                ' steps, so they never enter the balance arithmetic.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, " &
                                  "ProductID) " &
                              "SELECT DISTINCT '" & strUserID & "', '" & strReportFile & "', " &
                                  "'1) Total Receipts', tblInventoryReports.WarehouseID, tblInventoryReports.ProductID " &
                                  "FROM tblInventoryReports WHERE UserName = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                Call Execute_SQL(strSQL, Report_Info)
                ' Empty '2) Total Distributions' row per warehouse and product pair, so a product
                ' with no shipments still shows the category.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, " &
                                  "ProductID) " &
                              "SELECT DISTINCT '" & strUserID & "', '" & strReportFile & "', " &
                                  "'2) Total Distributions', tblInventoryReports.WarehouseID, tblInventoryReports.ProductID " &
                                  "FROM tblInventoryReports WHERE UserName = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                Call Execute_SQL(strSQL, Report_Info)
                ' Empty '3) Total Positive Adjustments' row per pair. Its value columns are left
                ' unset, as in the other filler rows.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, " &
                                  "ProductID) " &
                              "SELECT DISTINCT '" & strUserID & "', '" & strReportFile & "', " &
                                  "'3) Total Positive Adjustments', tblInventoryReports.WarehouseID, tblInventoryReports.ProductID " &
                                  "FROM tblInventoryReports WHERE UserName = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                Call Execute_SQL(strSQL, Report_Info)
                ' Empty '4) Total Negative Adjustments' row per pair, filled the same way as the
                ' categories above.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, " &
                                  "ProductID) " &
                              "SELECT DISTINCT '" & strUserID & "', '" & strReportFile & "', " &
                                  "'4) Total Negative Adjustments', tblInventoryReports.WarehouseID, tblInventoryReports.ProductID " &
                                  "FROM tblInventoryReports WHERE UserName = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                Call Execute_SQL(strSQL, Report_Info)
                ' Empty '5) Total Transfers/Transforms In/Out' row per pair, so the transfer
                ' category appears for every product.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, " &
                                  "ProductID) " &
                              "SELECT DISTINCT '" & strUserID & "', '" & strReportFile & "', " &
                                  "'5) Total Transfers/Transforms In/Out', tblInventoryReports.WarehouseID, tblInventoryReports.ProductID " &
                                  "FROM tblInventoryReports WHERE UserName = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                Call Execute_SQL(strSQL, Report_Info)
                ' Empty '6) Total Ending Balance' row per pair. Products that already have a
                ' computed '6)' row receive this keys-only row alongside it.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, " &
                                  "ProductID) " &
                              "SELECT DISTINCT '" & strUserID & "', '" & strReportFile & "', " &
                                  "'6) Total Ending Balance', tblInventoryReports.WarehouseID, tblInventoryReports.ProductID " &
                                  "FROM tblInventoryReports WHERE UserName = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                frmWait.Dispose()
            ' Older movement layout. It uses no RecordType and instead fills Prior and Period
            ' columns for receipts, adjustments and shipments in separate rows per warehouse and
            ' product. The period end here is the End date at 11:59:00 PM, built inline by SQLDate
            ' without CONVERT. Activity before Beg goes into the Prior columns.
            Case "rptInventoryMovementOld.rpt"
                Call Confirm_Workfile(Report_Info)
                frmWait = New frmProgress
                frmWait.Text = strReportTitle
                frmWait.lblProgress.Text = "Building work file..."
                frmWait.Refresh()
                frmWait.ProgressBar1.Visible = False
                frmWait.Show()
                '*******************************************************************************************************************************
                Report_Info.AutoSQL = "{tblInventoryReports.UserName} = '" & Report_Info.UserID & "'"
                'Clear the report work file
                strSQL = "DELETE FROM tblInventoryReports WHERE UserName  = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                ' Same user- and report-scoped clear as the other branches. Here it runs after the
                ' progress window is shown.
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate All Log Adjustments
                frmWait.lblProgress.Text = "Calculating log adjustments..."
                frmWait.Refresh()
                ' Adjustments with nonzero AdjQty, split by TransDate into Prior (before Beg) and
                ' Period (Beg through End 11:59:00 PM). Weight is AdjQty × tblLogDet.Weight.
                ' Adjustments dated after the period end fall into neither pair of sums and add 0.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, WarehouseID, ProductID, " & _
                            "PriorAdjustQty, PriorAdjustLBS, PeriodAdjustQty, PeriodAdjustLBS) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', tblLogAdjust.WarehouseID, " & _
                            "tblLogAdjust.ProductID, SUM(" & _
                            SQLIif("TransDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False), "tblLogAdjust.AdjQty", "0") & ") AS PriorAdjustQty, " & _
                            "SUM(" & SQLIif("TransDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False), "tblLogAdjust.AdjQty * tblLogDet.Weight", "0") & ") AS PriorAdjustLBS, " & _
                            "SUM(" & SQLIif("TransDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND TransDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogAdjust.AdjQty", "0") & ") AS PeriodAdjustQty, " & _
                            "SUM(" & SQLIif("TransDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND TransDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogAdjust.AdjQty * tblLogDet.Weight", "0") & ") AS PeriodAdjustLBS " & _
                                "FROM tblLogAdjust INNER JOIN tblLogDet " & _
                                    "ON (tblLogAdjust.ProductID = tblLogDet.ProductID) AND (tblLogAdjust.LogID = tblLogDet.LogID) " & _
                                    "WHERE tblLogAdjust.AdjQty <> 0 GROUP BY tblLogAdjust.WarehouseID, tblLogAdjust.ProductID"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate All Receipts
                frmWait.lblProgress.Text = "Calculating receipts..."
                frmWait.Refresh()
                ' Receipt quantities here come from QuantityRequested, not QuantityReceived, for
                ' 'Receipt' logs only, with the same Prior and Period split by ReceivedDate.
                ' Receipt lines dated after the period add 0 to all four sums.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, WarehouseID, ProductID, " & _
                            "PriorReceiptQty, PriorReceiptLBS, PeriodReceiptQty, PeriodReceiptLBS) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', tblLog.WarehouseID, " & _
                             "tblLogDet.ProductID, SUM(" & _
                                  SQLIif("tblLogDet.ReceivedDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False), "tblLogDet.QuantityRequested", "0") & ") AS PriorReceiptQty, SUM(" & _
                                  SQLIif("tblLogDet.ReceivedDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False), "tblLogDet.QuantityRequested * tblLogDet.Weight", "0") & ") AS PriorReceiptLBS, SUM(" & _
                                  SQLIif("tblLogDet.ReceivedDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND tblLogDet.ReceivedDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogDet.QuantityRequested", "0") & ") AS PeriodReceiptQty, SUM(" & _
                                  SQLIif("tblLogDet.ReceivedDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND tblLogDet.ReceivedDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogDet.QuantityRequested * tblLogDet.Weight", "0") & ") AS PeriodReceiptLBS FROM " & _
                             "tblLog INNER JOIN tblLogDet ON tblLog.LogID = tblLogDet.LogID WHERE tblLogDet.QuantityRequested <> 0 AND tblLog.LogType = " & _
                             " 'Receipt'GROUP BY tblLog.WarehouseID, tblLogDet.ProductID"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate All Distributions
                frmWait.lblProgress.Text = "Calculating shipments..."
                frmWait.Refresh()
                ' Products that have units tied to an order line (OrderDetID <> 0). One
                ' per-product query runs for each, and the progress bar maximum is the number of
                ' such products. With no rows the loop is skipped and no shipment rows are
                ' written.
                strSQL = "SELECT DISTINCT ProductID FROM tblLogDetDet WHERE tblLogDetDet.OrderDetID <> 0"
                ds = New DataSet
                Call Get_Dataset(ds, strSQL, Report_Info)
                frmWait.ProgressBar1.Maximum = ds.Tables(0).Rows.Count
                i_NumRecords = 0
                frmWait.ProgressBar1.Visible = True
                ' The bar advances one step per product. Example: with 250 products, it reaches
                ' 250 on the last pass.
                For Each dr In ds.Tables(0).Rows
                    i_NumRecords = i_NumRecords + 1
                    frmWait.ProgressBar1.Value = CInt(i_NumRecords)
                    frmWait.Refresh()

                    ' RIGHT JOINs keep every tblLogDetDet row of this product even when its
                    ' OrderDetID matches no tblOrderDet or tblOrder row. Such rows have a null
                    ' tblOrder.OrderID and are counted as prior shipments. Picked-up orders before
                    ' Beg are prior, and those from Beg through End 11:59:00 PM are period. Orders
                    ' not picked up, or picked up later, add 0.
                    strSQL = "SELECT tblLog.WarehouseID, tblLogDet.ProductID, SUM(" & _
                            SQLIif("(tblOrder.OrderID IS Null AND tblLogDetDet.OrderDetID <> 0) OR (tblOrder.PickedUp <> 0 AND tblOrder.PickUpDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & ")", "tblLogDetDet.Quantity", "0") & ") AS PriorShipQty, " & _
                        "SUM(" & SQLIif("(tblOrder.OrderID IS Null AND tblLogDetDet.OrderDetID <> 0) OR (tblOrder.PickedUp <> 0 AND tblOrder.PickUpDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & ")", "tblLogDetDet.Quantity * tblLogDet.Weight", "0") & ") AS PriorShipLBS, " & _
                        "SUM(" & SQLIif("tblOrder.PickedUp <> 0 AND tblOrder.PickUpDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND tblOrder.PickUpDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogDetDet.Quantity", "0") & ") AS PeriodShipQty, " & _
                        "SUM(" & SQLIif("tblOrder.PickedUp <> 0 AND tblOrder.PickUpDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND tblOrder.PickUpDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogDetDet.Quantity * tblLogDet.Weight", "0") & ") AS PeriodShipLBS " & _
                        "FROM tblOrder RIGHT JOIN (tblOrderDet RIGHT JOIN ((tblLog INNER JOIN tblLogDet " & _
                                "ON tblLog.LogID = tblLogDet.LogID) INNER JOIN tblLogDetDet ON (tblLogDet.ProductID = tblLogDetDet.ProductID) " & _
                                "AND (tblLogDet.LogID = tblLogDetDet.LogID)) ON tblOrderDet.OrderDetID = tblLogDetDet.OrderDetID) " & _
                             "ON tblOrder.OrderID = tblOrderDet.OrderID " & _
                        "WHERE tblLogDet.ProductID = " & dr("ProductID") & " AND tblLogDetDet.OrderDetID <> 0 " & _
                        " GROUP BY tblLog.WarehouseID, tblLogDet.ProductID "

                    ds2 = New DataSet
                    Call Get_Dataset(ds2, strSQL, Report_Info)
                    For Each dr2 In ds2.Tables(0).Rows
                        ' One INSERT per warehouse and product row, with the values written into
                        ' the text (Str writes a decimal point whatever the regional settings).
                        ' Every SUM has an ELSE 0 branch and each group has at least one row, so
                        ' none of the four values is NULL.
                        strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, WarehouseID, ProductID, " & _
                            "PriorShipQty, PriorShipLBS, PeriodShipQty, PeriodShipLBS) " & _
                        "VALUES ('" & strUserID & "', '" & strReportFile & "', " & _
                        dr2("WarehouseID") & ", " & dr2("ProductID") & ", " & _
                        Str(dr2("PriorShipQty")) & ", " & Str(dr2("PriorShipLBS")) & ", " & _
                        Str(dr2("PeriodShipQty")) & ", " & Str(dr2("PeriodShipLBS")) & ")"
                        Call Execute_SQL(strSQL, Report_Info)
                    Next dr2
                    ds2.Dispose()
                Next dr
                frmWait.Dispose()
                ds.Dispose()
                GC.Collect()
            ' Inventory change layout. It matches the older movement branch except that every row
            ' also carries LogID and groups by it. Its receipt statement has no LogType filter, so
            ' every log type with a nonzero QuantityRequested is read.
            Case "rptInventoryChangeList.rpt", "rptInventoryChangeSumm.rpt"
                Call Confirm_Workfile(Report_Info)
                Report_Info.AutoSQL = "{tblInventoryReports.UserName} = '" & Report_Info.UserID & "'"
                frmWait = New frmProgress
                frmWait.Text = strReportTitle
                frmWait.lblProgress.Text = "Building work file..."
                frmWait.Refresh()
                frmWait.ProgressBar1.Visible = False
                frmWait.Show()
                'Clear the report work file
                strSQL = "DELETE FROM tblInventoryReports WHERE UserName  = '" & strUserID & "' AND RecordDescription = '" & strReportFile & "'"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate All Log Adjustments
                frmWait.lblProgress.Text = "Calculating log adjustments..."
                frmWait.Refresh()
                ' Adjustments per warehouse, log and product, split into Prior and Period by
                ' TransDate, with weight as AdjQty × tblLogDet.Weight.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, WarehouseID, LogID, ProductID, " & _
                            "PriorAdjustQty, PriorAdjustLBS, PeriodAdjustQty, PeriodAdjustLBS) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', tblLogAdjust.WarehouseID, " & _
                            "tblLogAdjust.LogID, tblLogAdjust.ProductID, SUM(" & _
                            SQLIif("TransDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False), "tblLogAdjust.AdjQty", "0") & ") AS PriorAdjustQty, " & _
                            "SUM(" & SQLIif("TransDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False), "tblLogAdjust.AdjQty * tblLogDet.Weight", "0") & ") AS PriorAdjustLBS, " & _
                            "SUM(" & SQLIif("TransDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND TransDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogAdjust.AdjQty", "0") & ") AS PeriodAdjustQty, " & _
                            "SUM(" & SQLIif("TransDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND TransDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogAdjust.AdjQty * tblLogDet.Weight", "0") & ") AS PeriodAdjustLBS " & _
                                "FROM tblLogAdjust INNER JOIN tblLogDet " & _
                                    "ON (tblLogAdjust.ProductID = tblLogDet.ProductID) AND (tblLogAdjust.LogID = tblLogDet.LogID) " & _
                                    "WHERE tblLogAdjust.AdjQty <> 0 GROUP BY tblLogAdjust.WarehouseID, tblLogAdjust.LogID, tblLogAdjust.ProductID"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate All Receipts
                frmWait.lblProgress.Text = "Calculating receipts..."
                frmWait.Refresh()
                ' Receipts per warehouse, log and product from QuantityRequested, split by
                ' ReceivedDate. Any log type is taken.
                strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, WarehouseID, LogID, ProductID, " & _
                            "PriorReceiptQty, PriorReceiptLBS, PeriodReceiptQty, PeriodReceiptLBS) " & _
                         "SELECT '" & strUserID & "', '" & strReportFile & "', tblLog.WarehouseID, " & _
                             "tblLog.LogID, tblLogDet.ProductID, SUM(" & _
                                  SQLIif("tblLogDet.ReceivedDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False), "tblLogDet.QuantityRequested", "0") & ") AS PriorReceiptQty, SUM(" & _
                                  SQLIif("tblLogDet.ReceivedDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False), "tblLogDet.QuantityRequested * tblLogDet.Weight", "0") & ") AS PriorReceiptLBS, SUM(" & _
                                  SQLIif("tblLogDet.ReceivedDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND tblLogDet.ReceivedDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogDet.QuantityRequested", "0") & ") AS PeriodReceiptQty, SUM(" & _
                                  SQLIif("tblLogDet.ReceivedDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND tblLogDet.ReceivedDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogDet.QuantityRequested * tblLogDet.Weight", "0") & ") AS PeriodReceiptLBS FROM " & _
                             "tblLog INNER JOIN tblLogDet ON tblLog.LogID = tblLogDet.LogID WHERE tblLogDet.QuantityRequested <> 0 GROUP BY tblLog.WarehouseID, " & _
                                  "tblLog.LogID, tblLogDet.ProductID"
                Call Execute_SQL(strSQL, Report_Info)
                '*******************************************************************************************************************************
                'Calculate All Distributions
                frmWait.lblProgress.Text = "Calculating shipments..."
                frmWait.Refresh()
                ' Same product list and progress handling as the older movement branch. The bar
                ' maximum is the count of distinct products with order-linked units.
                strSQL = "SELECT DISTINCT ProductID FROM tblLogDetDet WHERE tblLogDetDet.OrderDetID <> 0"
                ds = New DataSet
                Call Get_Dataset(ds, strSQL, Report_Info)
                frmWait.ProgressBar1.Maximum = ds.Tables(0).Rows.Count
                i_NumRecords = 0
                frmWait.ProgressBar1.Visible = True
                For Each dr In ds.Tables(0).Rows
                    i_NumRecords = i_NumRecords + 1
                    frmWait.ProgressBar1.Value = CInt(i_NumRecords)
                    frmWait.Refresh()

                    ' Same shipment rules as the older movement query: units with no matching
                    ' order count as prior. The only difference is that grouping by LogID gives
                    ' one result row per log.
                    strSQL = "SELECT tblLog.WarehouseID, tblLog.LogID, tblLogDet.ProductID, SUM(" & _
                            SQLIif("(tblOrder.OrderID IS Null AND tblLogDetDet.OrderDetID <> 0) OR (tblOrder.PickedUp <> 0 AND tblOrder.PickUpDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & ")", "tblLogDetDet.Quantity", "0") & ") AS PriorShipQty, " & _
                        "SUM(" & SQLIif("(tblOrder.OrderID IS Null AND tblLogDetDet.OrderDetID <> 0) OR (tblOrder.PickedUp <> 0 AND tblOrder.PickUpDate < " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & ")", "tblLogDetDet.Quantity * tblLogDet.Weight", "0") & ") AS PriorShipLBS, " & _
                        "SUM(" & SQLIif("tblOrder.PickedUp <> 0 AND tblOrder.PickUpDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND tblOrder.PickUpDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogDetDet.Quantity", "0") & ") AS PeriodShipQty, " & _
                        "SUM(" & SQLIif("tblOrder.PickedUp <> 0 AND tblOrder.PickUpDate >= " & SQLDate(CDate(Parse_Parameter(Report_Info, "Beg Date")), False) & " AND tblOrder.PickUpDate <= " & SQLDate(CDate(Parse_Parameter(Report_Info, "End Date") & " 11:59:00 PM"), True), "tblLogDetDet.Quantity * tblLogDet.Weight", "0") & ") AS PeriodShipLBS " & _
                        "FROM tblOrder RIGHT JOIN (tblOrderDet RIGHT JOIN ((tblLog INNER JOIN tblLogDet " & _
                                "ON tblLog.LogID = tblLogDet.LogID) INNER JOIN tblLogDetDet ON (tblLogDet.ProductID = tblLogDetDet.ProductID) " & _
                                "AND (tblLogDet.LogID = tblLogDetDet.LogID)) ON tblOrderDet.OrderDetID = tblLogDetDet.OrderDetID) " & _
                             "ON tblOrder.OrderID = tblOrderDet.OrderID " & _
                        "WHERE tblLogDet.ProductID = " & dr("ProductID") & " AND tblLogDetDet.OrderDetID <> 0 " & _
                        " GROUP BY tblLog.WarehouseID, tblLog.LogID, tblLogDet.ProductID "
                    ds2 = New DataSet
                    Call Get_Dataset(ds2, strSQL, Report_Info)
                    For Each dr2 In ds2.Tables(0).Rows
                        ' Writes each per-log shipment row, including LogID. Its values follow the
                        ' same non-NULL rule as the older branch.
                        strSQL = "INSERT INTO tblInventoryReports (UserName, RecordDescription, WarehouseID, LogID, ProductID, " & _
                            "PriorShipQty, PriorShipLBS, PeriodShipQty, PeriodShipLBS) " & _
                        "VALUES ('" & strUserID & "', '" & strReportFile & "', " & _
                        dr2("WarehouseID") & ", " & dr2("LogID") & ", " & dr2("ProductID") & ", " & _
                        Str(dr2("PriorShipQty")) & ", " & Str(dr2("PriorShipLBS")) & ", " & _
                        Str(dr2("PeriodShipQty")) & ", " & Str(dr2("PeriodShipLBS")) & ")"
                        Call Execute_SQL(strSQL, Report_Info)
                    Next dr2
                    ds2.Dispose()
                Next dr
                ds.Dispose()
                frmWait.Dispose()
                GC.Collect()
            ' Reports not listed above get no work file, no notice and an empty selection formula.
            Case Else
                Report_Info.AutoSQL = ""
        End Select
        '*******************************************************************************************************************************
        'Dispose of the objecst
        dsData.Dispose()
        dsData2.Dispose()
        cnnADO.Dispose()
        GC.Collect()
        Exit Sub

Close_Wait:
        Dim exStep As Exception = Err.GetException()
        If Not frmWait Is Nothing Then frmWait.Dispose()
        On Error GoTo 0
        Throw exStep
    End Sub
    ''' <summary>
    ''' Returns a quoted SQL literal, either 'yyyy-MM-dd' or 'yyyy-MM-dd HH:mm:ss', whatever the
    ''' regional settings. The inventory and receivable branches wrap the timed form in CONVERT
    ''' style 102.
    ''' </summary>
    Public Function SQLDate(ByVal dateIn As DateTime, ByVal IncludeTime As Boolean) As String
        'strDate returns YYYY-MM-DD HH:MM:SS in SQL server format.
        '   Hours are in 24-hour time.
        'dateIn is the date to be converted to SQL
        'IncludeTime (boolean) is whether to include time, false just returns "YYYY-MM-DD"

        If Not IncludeTime Then
            SQLDate = "'" & Format(dateIn, "yyyy-MM-dd") & "'"
        Else
            SQLDate = "'" & dateIn.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"
        End If

    End Function
    ''' <summary>
    ''' Shows the work-file notice unless this user chose to hide it for this report. The choice is
    ''' kept in the registry under HKEY_CURRENT_USER\Daldatec\&lt;UserID&gt;\&lt;ReportName&gt;.
    ''' Answering Yes keeps the notice for next time and No hides it. Either way the caller goes on
    ''' to build the work file.
    ''' </summary>
    Private Sub Confirm_Workfile(ByVal ReportInfo As Report_Stuff)

        Dim rkSub As RegistryKey
        Dim booMessage As Boolean
        Dim result As MsgBoxResult
        'enter data into the registry
        Registry.CurrentUser.CreateSubKey("Daldatec").Close()
        Registry.CurrentUser.CreateSubKey("Daldatec\" & ReportInfo.UserID).Close()
        Registry.CurrentUser.CreateSubKey("Daldatec\" & ReportInfo.UserID & "\" & ReportInfo.ReportName).Close()
        ' Reopened writable, because SetValue below needs write access to this key.
        rkSub = Registry.CurrentUser.OpenSubKey("Daldatec\" & ReportInfo.UserID & "\" & ReportInfo.ReportName, True)
        Try
            ' A missing value returns the default False. SetValue with a Boolean stores the text
            ' "True" or "False", which CBool reads back. A stored value CBool cannot convert lands
            ' in Catch, which resets it to False.
            booMessage = CBool(rkSub.GetValue("WorkFileMessageHide", False))
        Catch ex As Exception
            Registry.LocalMachine.CreateSubKey("Software\Daldatec\" & ReportInfo.ReportName)
            rkSub.SetValue("WorkFileMessageHide", False)
        End Try
        ' Read again after the Try, so a value reset in the Catch block is picked up here.
        booMessage = CBool(rkSub.GetValue("WorkFileMessageHide", False))
        If Not booMessage Then
            ' Yes keeps WorkFileMessageHide False; No sets it True so the notice is skipped on
            ' later runs.
            result = MsgBox("Any activity while the report is generating can invalidate the report." & vbCrLf & _
                            "Continuing showing this notice for this report?", MsgBoxStyle.YesNo, "Report - " & ReportInfo.ReportName)
            If result = MsgBoxResult.Yes Then
                rkSub.SetValue("WorkFileMessageHide", False)
            Else
                rkSub.SetValue("WorkFileMessageHide", True)
            End If
        End If
        rkSub.Close()


    End Sub
    ''' <summary>
    ''' Only "Money" is recognised; any other type returns an empty string. The inner DECIMAL(8,2)
    ''' rounds to two places and holds at most 999999.99, so a larger value makes the SQL cast fail
    ''' when the statement runs.
    ''' </summary>
    Public Function SQLFormat(ByVal strToFormat As String, ByVal strFormatType As String) As String

        Dim strFormatted As String
        strFormatted = ""

        Select Case strFormatType
            Case "Money"
                strFormatted = "CAST(CAST(" & strToFormat & " AS DECIMAL(8,2)) AS Money)"
        End Select

        SQLFormat = strFormatted

    End Function
    ''' <summary>
    ''' Wraps DateField in DATEPART for "HOUR" or "MINUTE", matched exactly. Any other InFunction
    ''' returns an empty string.
    ''' </summary>
    Public Function SQLHourMin(ByVal DateField As String, ByVal InFunction As String) As String

        Dim strMinute As String
        strMinute = ""
        If InFunction = "HOUR" Then
            strMinute = "DATEPART(Hour," & DateField & ")"
        End If

        If InFunction = "MINUTE" Then
            strMinute = "DATEPART(Minute," & DateField & ")"
        End If

        SQLHourMin = strMinute

    End Function
    ''' <summary>
    ''' Produces "(CASE WHEN &lt;if&gt; THEN &lt;then&gt; ELSE &lt;else&gt; END)". The outer
    ''' parentheses are what let callers write "SUM " &amp; SQLIif(...) and append " * -1" to negate
    ''' the whole result. Example: SQLIif("d &lt;= e", "x", "0") &amp; " * -1" gives "(CASE WHEN d
    ''' &lt;= e THEN x ELSE 0 END) * -1".
    ''' </summary>
    Public Function SQLIif(ByVal strIf As String, ByVal strThen As String, ByVal strElse As String) As String

        Dim strIif As String
        strIif = ""

        strIif = "(CASE WHEN " & strIf & " THEN " & strThen & " ELSE " & strElse & " END)"
        SQLIif = strIif

    End Function
    ''' <summary>
    ''' Maps True to 1 and False to 0 for SQL bit columns and comparisons.
    ''' </summary>
    Public Function SQLBoolean(ByVal booVar As Boolean) As Integer
        If booVar = True Then
            SQLBoolean = 1
        Else
            SQLBoolean = 0
        End If

        Return SQLBoolean

    End Function
    ''' <summary>
    ''' Appends "*-1" to the expression text with no parentheses. A compound expression must be
    ''' passed already parenthesised: "a+b" becomes "a+b*-1", which negates only b.
    ''' </summary>
    Public Function SQLBit(ByVal strVariable As String) As String

        Dim strPlus As String

        strPlus = ""

        strPlus = strVariable & "*-1"

        SQLBit = strPlus

    End Function
    ''' <summary>
    ''' Wraps the title in backquotes, leaving any backquote inside the title as it is.
    ''' </summary>
    Public Function SQLTitle(ByVal strTitle As String) As String
        Dim strWorking As String

        strWorking = "`" & strTitle & "`"

        SQLTitle = strWorking
    End Function
    ''' <summary>
    ''' Value is placed as an expression, such as a column name or an already-quoted literal. The
    ''' search and replace texts are put inside single quotes as given, so they must not contain a
    ''' single quote.
    ''' </summary>
    Public Function SQLReplace(ByVal Value As String, ByVal strSearch As String, ByVal strReplace As String) As String
        SQLReplace = "Replace(" & Value & ",'" & strSearch & "','" & strReplace & "')"
    End Function
End Module
