' Builds the localized column set for the payment-list grid, loads payment, discount, package,
' voucher and patient data, and computes the totals shown on the payment screen. All the load
' methods except RefreshPatInfo and RefreshVoucher pass a query to setClsDB on the shared db
' field, reuse db.Connection, and return that same db object. db therefore must already hold a
' Database before they run, and RefreshPatInfo replaces it with a new one. calAmt,
' CalDisctSubTotal and CalNetAmtBeforeTax all write each discount line's computed subtotal back
' into the caller's discount rows. calAmt also fills the screen's total labels. The prescription
' helpers turn prescription rows into day counts and day-based amounts.
Imports System.Windows.Forms

Partial Public Class clsPayment

    ''' <summary>
    ''' Adds the grid's columns in the language held in msLang, which can be "tc", "sc" or "en". Any
    ''' other value adds no columns, and the sort loop below then touches only the columns the grid
    ''' already had. Each branch adds the same twelve data fields in the same order, so code that
    ''' reads these columns by field name works in every language.
    ''' </summary>
    Public Sub AdducPaymentListColumns(ByVal pgrdPaymentList As DataGridView)

        Select Case msLang
            Case "tc"
                GridHelper.addColumn(pgrdPaymentList, "狀態", "regStatus_name", 60, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "登記編號", "reg_id", 145, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "病人編號", "pat_id", 125, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "診症編號", "consult_id", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "病人姓名", "pat_chi_name", 185, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' In the Chinese branches this flag is computed from dbType, so pat_eng_name gets
                ' True only on an MSSQL server, and location_name below gets True only on MySQL.
                GridHelper.addColumn(pgrdPaymentList, "病人姓名", "pat_eng_name", 155, 0, dbType = DB_SERVER_TYPE.MSSQL, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "登記醫師", "reg_cmp_name", 120, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "配藥地點", "location_name", 185, 0, dbType = DB_SERVER_TYPE.MYSQL, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' The three columns with empty headers and regStatus_id get width 0 and False, so
                ' each row carries its order, start-time and status-id values without a heading.
                GridHelper.addColumn(pgrdPaymentList, "", "reg_pay_order", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "", "regStatus_order", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "", "reg_start_time", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "狀態", "regStatus_id", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
            Case "sc"
                GridHelper.addColumn(pgrdPaymentList, "状态", "regStatus_name", 80, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "登记编号", "reg_id", 125, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "病人编号", "pat_id", 125, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "诊症编号", "consult_id", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "病人姓名", "pat_chi_name", 185, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "病人姓名", "pat_eng_name", 155, 0, dbType = DB_SERVER_TYPE.MSSQL, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "登记医师", "reg_cmp_name", 120, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "配药地点", "location_name", 185, 0, dbType = DB_SERVER_TYPE.MYSQL, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "", "reg_pay_order", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "", "regStatus_order", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "", "reg_start_time", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "状态", "regStatus_id", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
            Case "en"
                GridHelper.addColumn(pgrdPaymentList, "Status", "regStatus_name", 80, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "Registration ID", "reg_id", 125, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "Patient ID", "pat_id", 125, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "Consult ID", "consult_id", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' In English the name flags swap: pat_chi_name is False and pat_eng_name is True
                ' whatever dbType is. Only location_name still depends on the server type.
                GridHelper.addColumn(pgrdPaymentList, "Patient Name", "pat_chi_name", 185, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "Patient Name", "pat_eng_name", 185, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "CMP", "reg_cmp_name", 120, 0, True, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "Dispensing Location", "location_name", 185, 0, dbType = DB_SERVER_TYPE.MYSQL, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "", "reg_pay_order", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "", "regStatus_order", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "", "reg_start_time", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pgrdPaymentList, "Status", "regStatus_id", 0, 0, False, True, 1, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
        End Select

        ' Every column, including any that were there before this call, gets NotSortable, so a
        ' header click never reorders the rows.
        For Each column As DataGridViewColumn In pgrdPaymentList.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next column
    End Sub

    ''' <summary>
    ''' Replaces the shared db with a new Database built from the patient query, passing
    ''' psEncryptKey on unchanged. Since the other load methods reuse db.Connection, they pick up
    ''' whatever connection this new object holds.
    ''' </summary>
    Public Function RefreshPatInfo(ByVal sPatNo As String, Optional psEncryptKey As String = "") As Database
        db = New Database(clsSQL.RefreshPatInfo(sPatNo, psEncryptKey))
        Return db
    End Function

    Public Function RefreshPaymentGrp() As Database
        db.setClsDB(clsSQL.GetPaymentGrp, db.Connection, True)
        Return db
    End Function

    ''' <summary>
    ''' Runs the same GetPaymentGrp query as RefreshPaymentGrp, so both methods load the same data
    ''' into db.
    ''' </summary>
    Public Function RefreshDisctGrp() As Database
        db.setClsDB(clsSQL.GetPaymentGrp, db.Connection, True)
        Return db
    End Function

    Public Function RefreshPayment() As Database
        db.setClsDB(clsSQL.GetPayment, db.Connection, True)
        Return db
    End Function

    Public Function RefreshDiscount() As Database
        db.setClsDB(clsSQL.GetDiscount, db.Connection, True)
        Return db
    End Function

    Public Function RefreshPackage() As Database
        db.setClsDB(clsSQL.GetPackageDtl, db.Connection, True)
        Return db
    End Function

    Public Function RefreshPatPackage(ByVal sPatNo As String) As Database
        db.setClsDB(clsSQL.GetPatientPack(sPatNo), db.Connection, True)
        Return db
    End Function

    Public Function GetPaymentList(ByVal sRegNo As String) As Database
        db.setClsDB(clsSQL.GetPaymentList(sRegNo), db.Connection, True)
        Return db
    End Function

    Public Function GetPaymentMethod() As Database
        db.setClsDB(clsSQL.fetchPaymentMethod, db.Connection, True)
        Return db
    End Function

    ''' <summary>
    ''' pbPrePaymentMode is passed straight to clsSQL.GetPaymentDtl. Like the other load methods,
    ''' this one returns the shared db, so a caller holding an earlier return value is holding the
    ''' same object.
    ''' </summary>
    Public Function RefreshPatPaymentDtl(ByVal sRegNo As String, pbPrePaymentMode As Boolean) As Database
        db.setClsDB(clsSQL.GetPaymentDtl(sRegNo, pbPrePaymentMode), db.Connection, True)
        Return db
    End Function

    Public Function RefreshPatDisctDtl(ByVal sRegNo As String) As Database
        db.setClsDB(clsSQL.GetDiscountDtl(sRegNo), db.Connection, True)
        Return db
    End Function

    ''' <summary>
    ''' Reads payItem_herb_day for the given group and item. The method returns it as a Double only
    ''' when the text parses as an Integer: "7" gives 7.0, while "7.5", an empty value or any
    ''' exception give 0.
    ''' </summary>
    Public Function GetConsultWithPresDay(ByVal piPayGrpID As Integer, ByVal piPayItemID As Integer) As Double
        Try
            Dim herb_day As String
            Dim iHerbDay As Integer = 0
            herb_day = db.sExReader(clsSQL.GetConsultWithPresDay(piPayGrpID, piPayItemID), "payItem_herb_day")
            If Integer.TryParse(herb_day, iHerbDay) = True Then
                ' Runs the query a second time and converts that result rather than using
                ' iHerbDay, so the returned value comes from the second read.
                Return CDbl(db.sExReader(clsSQL.GetConsultWithPresDay(piPayGrpID, piPayItemID), "payItem_herb_day"))
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Uses a local Database instead of the shared db, so loading vouchers leaves db and its loaded
    ''' data as they were.
    ''' </summary>
    Public Function RefreshVoucher(ByVal psRegNo As String) As DataTable
        Dim dbTmp As New Database(clsSQL.fetchVoucher(psRegNo))
        Return dbTmp.DataTable
    End Function

    ''' <summary>
    ''' Computes the payment screen's figures and writes them into the given labels: item total,
    ''' discount lines, amount before tax, tax, tax-excluded portion, voucher total and amount to
    ''' pay. Any label except plblShdPayAmt may be Nothing and is then skipped. In prepayment mode
    ''' the method uses payDtl_prepaid_amt and skips tax and voucher work, so the amount to pay
    ''' becomes items plus discounts.
    ''' </summary>
    Public Sub calAmt(ByVal pdvPayList As DataTable,
                      ByVal pdvPaytDtl As DataView,
                      ByRef pdvDisctDtl As DataView,
                      ByVal pdvPresList As DataView,
                      ByVal pdvPresDetail As DataView,
                      ByVal pdtItemList As DataTable,
                      ByVal pdTaxRate As Double,
                      ByRef plblPayDtlTotal As Label,
                      ByRef plblBeforeTaxAmt As Label,
                      ByRef plblTaxExcludedAmt As Label,
                      ByRef plblTaxAmt As Label,
                      ByRef lblTotalVoucherAmt As Label,
                      ByRef plblShdPayAmt As Label,
                      ByVal bPrePaymentMode As Boolean)
        Try
            Dim dtPresList As DataTable = Nothing
            Dim dtPresDtl As DataTable = Nothing

            ' Either prescription view may be Nothing. Its table then stays Nothing and is passed
            ' to CalExcludedAmt that way.
            If Not pdvPresList Is Nothing Then
                dtPresList = pdvPresList.Table
            End If

            If Not pdvPresDetail Is Nothing Then
                dtPresDtl = pdvPresDetail.Table
            End If

            Dim dPayDtlTotal As Double = 0
            ' pdvPaytDtl itself must not be Nothing, because its Table is read before the null
            ' check.
            Dim dtPayDtl As DataTable = pdvPaytDtl.Table
            If Not dtPayDtl Is Nothing Then
                ' Voucher lines of type '醫療劵' are left out of the item total and summed on their
                ' own further down. Each line is rounded with dRounding before it is added, so the
                ' total is a sum of rounded amounts.
                For Each drPayDtl As DataRow In dtPayDtl.Select("payDtl_type <> '醫療劵'")
                    If drPayDtl.RowState = DataRowState.Deleted Then
                        Continue For
                    End If
                    If bPrePaymentMode Then
                        dPayDtlTotal += dRounding(drPayDtl.Item("payDtl_prepaid_amt"), False)
                    Else
                        dPayDtlTotal += dRounding(drPayDtl.Item("payDtl_subTotal"), False)
                    End If
                Next
            End If

            If Not plblPayDtlTotal Is Nothing Then
                plblPayDtlTotal.Text = Format(dRounding(dPayDtlTotal, False), sCostDoubleFormat)
            End If

            Dim dDisctDtlTotal As Double = 0
            ' Discount lines are computed from the full item total, not from the total left after
            ' earlier discounts. With items at 200, two "*" lines with value 0.9 each give -20 and
            ' -20. A "-" line is capped at the total: with items at 50 and a value of 80 it gives
            ' -50. A formula with neither sign keeps its stored subtotal and is only re-rounded. A
            ' formula with both signs is treated as "*".
            For q As Integer = 0 To pdvDisctDtl.Count - 1
                With pdvDisctDtl.Item(q)
                    If .Item("payDtl_formula").ToString.IndexOf("*") > -1 Then
                        ' The literal "-" in the format string stores the amount as negative text,
                        ' for example 200 * (1 - 0.9) = 20 becomes "-20.00". The sum of the
                        ' discount lines is therefore zero or below.
                        .Item("payDtl_subtotal") = Format(dRounding(dPayDtlTotal * CDec(1 - .Item("payDtl_val")), True), "-" + sCostDoubleFormat)
                    ElseIf .Item("payDtl_formula").ToString.IndexOf("-") > -1 Then
                        If dPayDtlTotal - .Item("payDtl_val") < 0 Then
                            .Item("payDtl_subtotal") = Format(dRounding(dPayDtlTotal, False), "-" + sCostDoubleFormat)
                        Else
                            .Item("payDtl_subtotal") = Format(dRounding(.Item("payDtl_val"), False), "-" + sCostDoubleFormat)
                        End If
                    End If
                    .Item("payDtl_subtotal") = Format(dRounding(.Item("payDtl_subtotal"), True), sCostDoubleFormat)
                    dDisctDtlTotal += .Item("payDtl_subtotal")
                End With
            Next

            Dim dTaxAmt As Double = 0
            Dim dTaxExcludedAmt As Double = 0
            Dim dVoucherAmt As Double = 0

            ' In prepayment mode dTaxAmt, dTaxExcludedAmt and dVoucherAmt stay 0, and the
            ' before-tax, tax, tax-excluded and voucher labels keep their old text.
            If bPrePaymentMode = False Then

                If Not plblBeforeTaxAmt Is Nothing Then
                    plblBeforeTaxAmt.Text = Format(dRounding(dPayDtlTotal, False) + dRounding(dDisctDtlTotal, False), sCostDoubleFormat)
                End If

                ' Tax is computed on items plus discounts: (200 + -20) * 5 / 100 = 9. Only the
                ' label is rounded; dTaxAmt keeps full precision until the amount to pay is worked
                ' out.
                dTaxAmt = (dRounding(dPayDtlTotal, False) + dRounding(dDisctDtlTotal, False)) * pdTaxRate / 100
                If Not plblTaxAmt Is Nothing Then
                    plblTaxAmt.Text = Format(dRounding(dTaxAmt, False), sCostDoubleFormat)
                End If

                If Not plblTaxExcludedAmt Is Nothing Then
                    ' Loops over every row of the underlying table, not just the rows the view
                    ' shows, and skips deleted rows. A line whose group and item match nothing in
                    ' pdvPayList is ignored.
                    For Each dr As DataRow In pdvPaytDtl.Table.Rows
                        If dr.RowState = DataRowState.Deleted Then
                            Continue For
                        End If
                        If pdvPayList.Select("payGrp_id = '" & dr.Item("payGrp_id") & "' AND payItem_id = '" & dr.Item("payItem_id") & "'").Length > 0 Then
                            ' Only lines whose item is of type '藥費' with herb cost setting
                            ' '配藥價' take part. CalExcludedAmt covers every prescription, so the
                            ' tax on it is taken once, however many such lines there are.
                            If pdvPayList.Select("payGrp_id = '" & dr.Item("payGrp_id") & "' AND payItem_id = '" & dr.Item("payItem_id") & "'")(0).Item("payItem_type_tc") = "藥費" AndAlso pdvPayList.Select("payGrp_id = '" & dr.Item("payGrp_id") & "' AND payItem_id = '" & dr.Item("payItem_id") & "'")(0).Item("payItem_herb_cost_setting_tc") = "配藥價" Then
                                ' The value is recomputed on each qualifying line but comes from
                                ' the same inputs each time. For example, an excluded amount of
                                ' 100 at 5% gives 5.
                                dTaxExcludedAmt = dRounding(CalExcludedAmt(dtPresList, dtPresDtl, pdtItemList) * pdTaxRate / 100, False)
                                plblTaxExcludedAmt.Text = Format(dRounding(dTaxExcludedAmt, False), sCostDoubleFormat)
                            End If
                        End If
                    Next
                    ' With nothing excluded the label shows 0. Otherwise the tax label is
                    ' overwritten with the tax net of the excluded part, 9 - 5 = 4, so plblTaxAmt
                    ' must not be Nothing in that case. When plblTaxExcludedAmt is Nothing, no
                    ' exclusion is computed at all and the full tax goes into the amount to pay.
                    If dTaxExcludedAmt = 0 Then
                        plblTaxExcludedAmt.Text = Format(dRounding(dTaxExcludedAmt, False), sCostDoubleFormat)
                    Else
                        plblTaxAmt.Text = Format(dRounding(dTaxAmt - dTaxExcludedAmt, False), sCostDoubleFormat)
                    End If
                End If

                If Not dtPayDtl Is Nothing Then
                    ' Vouchers are summed from payDtl_amt, not from the subtotal, and the rows are
                    ' not rounded one by one. The table's Select returns only current rows, so
                    ' deleted voucher rows are not counted.
                    For Each drVoucher As DataRow In dtPayDtl.Select("payDtl_type = '醫療劵'")
                        dVoucherAmt += drVoucher.Item("payDtl_amt")
                    Next
                Else
                    dVoucherAmt = 0
                End If

                If Not lblTotalVoucherAmt Is Nothing Then
                    lblTotalVoucherAmt.Text = Format(dRounding(dVoucherAmt, False), sCostDoubleFormat)
                End If

            End If

            ' The amount to pay is items + discounts + tax - excluded tax + vouchers, with each
            ' part rounded first and vouchers added with the sign they are stored with. With the
            ' figures above and no vouchers: 200 - 20 + 9 - 5 = 184.
            Dim dShdPayAmt As Double = dRounding(dPayDtlTotal, False) + dRounding(dDisctDtlTotal, True) + dRounding(dTaxAmt, False) - dRounding(dTaxExcludedAmt, False) + dRounding(dVoucherAmt, False)
            plblShdPayAmt.Text = Format(dShdPayAmt, sCostDoubleFormat)
        Catch ex As Exception
            ' Any exception is logged and swallowed. Labels and discount rows already written by
            ' then keep their new values.
            ErrorLog.errLog(ex, "")

        End Try
    End Sub

    ''' <summary>
    ''' Sums payDtl_amt over the rows the view shows, whatever their class, without rounding. An
    ''' empty view gives 0. A value that cannot be added raises an exception, which is logged, and
    ''' the method returns 0.
    ''' </summary>
    Public Function CalPayAmt(ByVal dvPaymentDtl As DataView) As Double
        Try
            Dim dTotal As Double = 0
            Dim dvRowView As DataRowView
            For q As Integer = 0 To dvPaymentDtl.Count - 1
                dvRowView = dvPaymentDtl.Item(q)
                dTotal += dvRowView.Item("payDtl_amt")
                dvRowView = Nothing
            Next
            Return dTotal
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Sums payDtl_subtotal over the visible rows, skipping those whose payDtl_class is "Voucher",
    ''' and rounds once at the end. calAmt instead excludes vouchers by payDtl_type '醫療劵'.
    ''' </summary>
    Public Function CalPaySubTotal(ByVal dvPaymentDtl As DataView) As Double
        Try
            Dim dTotal As Double = 0
            Dim dvRowView As DataRowView
            For q As Integer = 0 To dvPaymentDtl.Count - 1
                dvRowView = dvPaymentDtl.Item(q)
                If dvRowView.Item("payDtl_class") = "Voucher" Then
                    Continue For
                End If
                dTotal += dvRowView.Item("payDtl_subtotal")
                dvRowView = Nothing
            Next
            Return dRounding(dTotal, False)
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Starts from CalPaySubTotal and shows that pre-discount figure in plblPaymentDtlTotal when
    ''' given. It then writes each discount line's subtotal into its row and takes it off a running
    ''' total, so discounts compound. From 200, two 10% lines give -20 and then -18, leaving 162.
    ''' The voucher label's value, if the label is given, is taken off last.
    ''' </summary>
    Public Function CalDisctSubTotal(ByVal pdvPaymentDtl As DataView, ByRef pdvDiscountDtl As DataView, Optional ByRef plblPaymentDtlTotal As Label = Nothing, Optional plblVoucher As Label = Nothing) As Double
        Try
            Dim dTotal As Double = CalPaySubTotal(pdvPaymentDtl)
            If Not plblPaymentDtlTotal Is Nothing Then
                plblPaymentDtlTotal.Text = Format(dTotal, sCostDoubleFormat)
            End If
            For q As Integer = 0 To pdvDiscountDtl.Count - 1
                With pdvDiscountDtl.Item(q)

                    If .Item("payDtl_formula").ToString.IndexOf("*") > -1 Then
                        'percentage concession
                        .Item("payDtl_subtotal") = Format(dTotal * (1 - .Item("payDtl_val")), "-" + sCostDoubleFormat)
                    ElseIf .Item("payDtl_formula").ToString.IndexOf("-") > -1 Then
                        'fix amount concession
                        If dTotal - .Item("payDtl_val") < 0 Then
                            .Item("payDtl_subtotal") = Format(dTotal, "-" + sCostDoubleFormat)
                        Else
                            .Item("payDtl_subtotal") = Format(.Item("payDtl_val"), "-" + sCostDoubleFormat)
                        End If
                    End If
                    .Item("payDtl_subtotal") = Format(dRounding(.Item("payDtl_subtotal"), True), sCostDoubleFormat)
                    ' The subtotal is stored negative, so subtracting its negation lowers the
                    ' running total: "-20.00" takes 200 down to 180.
                    dTotal -= (-.Item("payDtl_subtotal"))
                End With
            Next
            If Not plblVoucher Is Nothing Then
                ' The label's text is converted to a number on its own. Text that does not
                ' convert, such as an empty string, raises an exception, which is logged, and the
                ' method returns 0.
                dTotal -= plblVoucher.Text
            End If
            Return dRounding(dTotal, False)
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Does the same compounding discount walk as CalDisctSubTotal, but rounds each discount with
    ''' dRounding(..., False) instead of True and takes no voucher off. It returns the net amount
    ''' before tax.
    ''' </summary>
    Public Function CalNetAmtBeforeTax(ByVal pdvPaymentDtl As DataView, ByRef pdvDiscountDtl As DataView, Optional ByRef plblPaymentDtlTotal As Label = Nothing) As Double
        Try
            Dim dTotal As Double = CalPaySubTotal(pdvPaymentDtl)
            If Not plblPaymentDtlTotal Is Nothing Then
                plblPaymentDtlTotal.Text = Format(dTotal, sCostDoubleFormat)
            End If
            For q As Integer = 0 To pdvDiscountDtl.Count - 1
                With pdvDiscountDtl.Item(q)

                    If .Item("payDtl_formula").ToString.IndexOf("*") > -1 Then
                        'percentage concession
                        .Item("payDtl_subtotal") = Format(dTotal * (1 - .Item("payDtl_val")), "-" + sCostDoubleFormat)
                    ElseIf .Item("payDtl_formula").ToString.IndexOf("-") > -1 Then
                        'fix amount concession
                        If dTotal - .Item("payDtl_val") < 0 Then
                            .Item("payDtl_subtotal") = Format(dTotal, "-" + sCostDoubleFormat)
                        Else
                            .Item("payDtl_subtotal") = Format(.Item("payDtl_val"), "-" + sCostDoubleFormat)
                        End If
                    End If
                    .Item("payDtl_subtotal") = Format(dRounding(.Item("payDtl_subtotal"), False), sCostDoubleFormat)
                    dTotal -= (-.Item("payDtl_subtotal"))
                End With
            Next

            Return dRounding(dTotal, False)
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Adds up pres_day for the prescriptions whose dispense flag is not 0 and multiplies by the
    ''' per-day amount. With A (5 days, flag 1), B (3 days, flag 0) and 10 per day, the result is
    ''' 50. GetRawPresDayAmt covers the other side, so the two together account for every
    ''' prescription that has detail rows.
    ''' </summary>
    Public Function GetGrdPresDayAmt(ByVal pdtPresList As DataTable, ByVal pdtPresDtl As DataTable, ByVal pdPresDayAmt As Double) As Double
        Try
            Dim iDay As Integer = 0
            For Each drpl As DataRow In pdtPresList.Rows
                If pdtPresDtl.Select("pres_id = '" & drpl.Item("pres_id") & "'").Length > 0 Then
                    ' Each prescription is judged by the presDtl_dispense of its own first
                    ' detail row. A prescription without detail rows adds no days.
                    If pdtPresDtl.Select("pres_id = '" & drpl.Item("pres_id") & "'")(0).Item("presDtl_dispense") = 0 Then
                        Continue For
                    End If

                    iDay += drpl.Item("pres_day")
                End If
            Next
            ' The day count is an Integer and is multiplied by the Double rate with no rounding.
            Return iDay * pdPresDayAmt
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Sums the days of flag-0 prescriptions and multiplies by the per-day amount. With the same A
    ''' and B at 10 per day, only B counts, giving 3 * 10 = 30.
    ''' </summary>
    Public Function GetRawPresDayAmt(ByVal pdtPresList As DataTable, ByVal pdtPresDtl As DataTable, ByVal pdPresDayAmt As Double) As Double
        Try
            Dim iDay As Integer = 0
            For Each drpl As DataRow In pdtPresList.Rows
                If pdtPresDtl.Select("pres_id = '" & drpl.Item("pres_id") & "'").Length > 0 Then
                    ' This counts the days that GetGrdPresDayAmt skips: those where the
                    ' prescription's first detail row's flag is 0.
                    If pdtPresDtl.Select("pres_id = '" & drpl.Item("pres_id") & "'")(0).Item("presDtl_dispense") = 0 Then

                        iDay += drpl.Item("pres_day")
                    Else

                        Continue For
                    End If
                End If

            Next
            Return iDay * pdPresDayAmt
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns disp_at_site from the first prescription whose pres_id matches. The result is 0 when
    ''' the table is Nothing, the ID is empty, nothing matches, or an exception is logged.
    ''' </summary>
    Public Function GetDispAtSite(ByVal pdtPresList As DataTable, ByVal psPresID As String) As Integer
        Try
            Dim iDispAtSite As Integer = 0
            If Not pdtPresList Is Nothing AndAlso Not String.IsNullOrEmpty(psPresID) Then
                If pdtPresList.Select("pres_id = '" & psPresID & "'").Length > 0 Then
                    iDispAtSite = pdtPresList.Select("pres_id = '" & psPresID & "'")(0).Item("disp_at_site")
                End If
            Else
                Return iDispAtSite
            End If
            Return iDispAtSite
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' A table that is Nothing gives 0. The summing branch skips deleted rows, and any exception is
    ''' logged and also gives 0.
    ''' </summary>
    Public Function GetPresDay(ByVal pdtPresList As DataTable, Optional ByVal psPresID As String = "") As Integer
        Try
            Dim iDay As Integer = 0
            If Not pdtPresList Is Nothing Then
                ' An empty ID sums pres_day over all prescriptions not deleted. Otherwise it
                ' takes the first match's days, or 0 when none match.
                If psPresID = "" Then
                    For Each drpl As DataRow In pdtPresList.Rows
                        If drpl.RowState = DataRowState.Deleted Then Continue For
                        iDay += drpl.Item("pres_day")
                    Next
                Else
                    If pdtPresList.Select("pres_id = '" & psPresID & "'").Length > 0 Then
                        iDay = pdtPresList.Select("pres_id = '" & psPresID & "'")(0).Item("pres_day")
                    End If
                End If
            End If


            Return iDay
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try

    End Function

End Class
