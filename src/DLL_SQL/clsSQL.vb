Imports DLL_Connection

Namespace Global.DLL_SQL
    ''' <summary>
    ''' The statements clsPayment runs. Every value goes in as a parameter; a table or column name
    ''' that a caller passes is quoted as an identifier.
    ''' </summary>
    Public Class clsSQL

#Region "Reads"
        ''' <summary>
        ''' Discount items; pbShowHidden False leaves out those not on display.
        ''' </summary>
        Public Function fetchPaymentDiscount(ByVal pbShowHidden As Boolean) As SqlStatement
            ' The boolean fills the first placeholder. With True, the OR is true for every row, so
            ' hidden items come back too. With False, only rows with payDisct_display = 1 remain.
            Return New SqlStatement("SELECT * FROM payment_discount WHERE (? OR payDisct_display = 1) ORDER BY payGrp_id, payDisct_id", pbShowHidden)
        End Function

        ''' <summary>
        ''' Same as fetchPaymentDiscount(False): only the discount items on display.
        ''' </summary>
        Public Function GetDiscount() As SqlStatement
            Return fetchPaymentDiscount(False)
        End Function

        ''' <summary>
        ''' The patient's row; with a key, the names stored encrypted come back decrypted.
        ''' </summary>
        Public Function RefreshPatInfo(ByVal psPatID As String, ByVal psEncryptKey As String) As SqlStatement
            ' With an empty key, every column comes back with the names as stored. The keyed
            ' branch below returns only pat_id and the two names.
            If psEncryptKey = "" Then Return New SqlStatement("SELECT * FROM patient WHERE pat_id = ?", psPatID)
            ' Values bind in the order of the placeholders: the key twice, once for each
            ' AES_DECRYPT, then the patient id. Each name is decoded from base64 before it is
            ' decrypted, and CAST AS CHAR turns the binary result back into text.
            Return New SqlStatement("SELECT pat_id, CAST(AES_DECRYPT(FROM_BASE64(pat_chi_name), ?) AS CHAR) AS pat_chi_name, " &
                                    "CAST(AES_DECRYPT(FROM_BASE64(pat_eng_name), ?) AS CHAR) AS pat_eng_name FROM patient WHERE pat_id = ?",
                                    psEncryptKey, psEncryptKey, psPatID)
        End Function

        Public Function GetPaymentGrp() As SqlStatement
            ' Plain text with no placeholders converts to a statement with no values.
            Return "SELECT * FROM payment_group ORDER BY payGrp_id"
        End Function

        Public Function GetPayment() As SqlStatement
            ' Items come back grouped by payGrp_id and, within each group, in payItem_order.
            Return "SELECT * FROM payment_item ORDER BY payGrp_id, payItem_order"
        End Function

        Public Function GetPackageDtl() As SqlStatement
            Return "SELECT * FROM package_detail ORDER BY pack_id, packDtl_order"
        End Function

        Public Function GetPatientPack(ByVal psPatID As String) As SqlStatement
            ' Only the patient's packages come back, in patpack_id order.
            Return New SqlStatement("SELECT * FROM patient_package WHERE pat_id = ? ORDER BY patpack_id", psPatID)
        End Function

        Public Function GetPaymentList(ByVal psRegID As String) As SqlStatement
            ' The rows of one payment share pay_id and come back in pay_row order. This is the
            ' same pay_row that InsertPaymentList_Full saves from piRow.
            Return New SqlStatement("SELECT * FROM payment WHERE reg_id = ? ORDER BY pay_id, pay_row", psRegID)
        End Function

        Public Function fetchPaymentMethod() As SqlStatement
            Return "SELECT * FROM payment_method ORDER BY payMethod_id"
        End Function

        ''' <summary>
        ''' The registration's lines other than discounts, with the names of the patient packages
        ''' they use; in prepayment mode only the prepaid lines.
        ''' </summary>
        Public Function GetPaymentDtl(ByVal psRegID As String, ByVal pbPrePaymentMode As Boolean) As SqlStatement
            ' Values bind as the registration id, then the prepayment flag. <=> is MySQL's
            ' null-safe equality, so NOT ... <=> 'DISCOUNT' also keeps lines whose class is NULL.
            ' With the flag False, NOT ? is true and all such lines return. With it True, only
            ' lines with payDtl_prepaid = 1 return. The LEFT JOIN keeps lines without a package
            ' and leaves the package columns NULL. Together with GetDiscountDtl, this splits a
            ' registration's lines with no line in both.
            Return New SqlStatement("SELECT d.*, p.patpack_used, p.patpack_pack_name_tc, p.patpack_pack_name_sc, p.patpack_pack_name_en, " &
                                    "p.patpack_packDtl_name_tc, p.patpack_packDtl_name_sc, p.patpack_packDtl_name_en " &
                                    "FROM payment_detail d LEFT JOIN patient_package p ON p.patpack_id = d.patPack_id " &
                                    "WHERE d.reg_id = ? AND NOT d.payDtl_class <=> 'DISCOUNT' AND (NOT ? OR d.payDtl_prepaid = 1) ORDER BY d.payDtl_order",
                                    psRegID, pbPrePaymentMode)
        End Function

        ''' <summary>
        ''' The registration's discount lines. The subtotal comes back as text, since addDisctItem
        ''' leaves it blank until the totals are worked out.
        ''' </summary>
        Public Function GetDiscountDtl(ByVal psRegID As String) As SqlStatement
            ' The columns are listed so that payDtl_subtotal can be cast. They cover every
            ' payment_detail column that InsertPaymentDtl reads from a row, so a loaded discount
            ' row can be saved again as it is.
            Return New SqlStatement("SELECT pay_id, reg_id, pat_id, cmp_code, payDtl_id, payDtl_order, payDtl_type, payDtl_class, payGrp_id, payItem_id, " &
                                    "payDtl_name_tc, payDtl_name_sc, payDtl_name_en, payDtl_prepaid, payDtl_amt, payDtl_combined, payDtl_discounted_amt, " &
                                    "payDtl_prepaid_amt, payDtl_formula, payDtl_val, CAST(payDtl_subtotal AS CHAR) AS payDtl_subtotal, payDtl_original_amt, " &
                                    "payDtl_staff_tc, payDtl_staff_sc, payDtl_staff_en, patPack_id " &
                                    "FROM payment_detail WHERE reg_id = ? AND payDtl_class = 'DISCOUNT' ORDER BY payDtl_order", psRegID)
        End Function

        Public Function GetConsultWithPresDay(ByVal piPayGrpID As Integer, ByVal piPayItemID As Integer) As SqlStatement
            ' The result is one payItem_herb_day value, or no row when the group and item pair
            ' does not exist.
            Return New SqlStatement("SELECT payItem_herb_day FROM payment_item WHERE payGrp_id = ? AND payItem_id = ?", piPayGrpID, piPayItemID)
        End Function

        Public Function fetchVoucher(ByVal psRegID As String) As SqlStatement
            ' Voided vouchers are left out, so after VoidVoucher this returns nothing for the
            ' registration.
            Return New SqlStatement("SELECT * FROM voucher WHERE reg_id = ? AND voucher_void = 0 ORDER BY voucher_id", psRegID)
        End Function

        Public Function GetPaymentCU(ByVal psPayID As String) As SqlStatement
            ' One payment's rows come back in the pay_row order they were saved with.
            Return New SqlStatement("SELECT * FROM payment WHERE pay_id = ? ORDER BY pay_row", psPayID)
        End Function

        Public Function fetchLocation() As SqlStatement
            Return "SELECT * FROM location ORDER BY location_id"
        End Function

        Public Function CheckPK(ByVal psRegID As String) As SqlStatement
            ' The alias pay_id holds a count, not an id. Reading column "pay_id" gives "0" when
            ' the registration has no payment.
            Return New SqlStatement("SELECT COUNT(*) AS pay_id FROM payment WHERE reg_id = ?", psRegID)
        End Function

        Public Function GetReEditPK(ByVal psRegID As String) As SqlStatement
            ' The latest payment comes first, so the first row holds the newest pay_id.
            Return New SqlStatement("SELECT pay_id FROM payment WHERE reg_id = ? ORDER BY create_dt DESC", psRegID)
        End Function

        ''' <summary>
        ''' The payment queue, names as stored. pbShowAll False leaves out registrations that
        ''' have a payment; piPayDisp 1 orders by start time, any other value by queue order.
        ''' </summary>
        Public Function ucPayment_RefreshList(ByVal pbShowAll As Boolean, ByVal psEncryptKey As String, ByVal piPayDisp As Integer) As SqlStatement
            ' With pbShowAll True, the WHERE is true for every registration. With False, only
            ' registrations with no payment row remain. The inner join on patient drops
            ' registrations without a matching patient, while the LEFT JOINs keep those without a
            ' status or location. The ORDER BY is picked as text before the statement is built, so
            ' only pbShowAll is bound. piPayDisp 1 orders by start time; 0 orders by
            ' reg_pay_order, then start time.
            Return New SqlStatement("SELECT s.regStatus_name, r.reg_id, r.pat_id, r.consult_id, p.pat_chi_name, p.pat_eng_name, r.reg_cmp_name, " &
                                    "l.location_name, r.reg_pay_order, s.regStatus_order, r.reg_start_time, r.regStatus_id " &
                                    "FROM registration r JOIN patient p ON p.pat_id = r.pat_id " &
                                    "LEFT JOIN registration_status s ON s.regStatus_id = r.regStatus_id " &
                                    "LEFT JOIN location l ON l.location_id = r.location_id " &
                                    "WHERE (? OR NOT EXISTS (SELECT 1 FROM payment y WHERE y.reg_id = r.reg_id)) " &
                                    IIf(piPayDisp = 1, "ORDER BY r.reg_start_time", "ORDER BY r.reg_pay_order, r.reg_start_time"), pbShowAll)
        End Function

        Public Function ucPayment_GetTempStatus(ByVal psRegID As String) As SqlStatement
            ' History rows come back in regStatusHist_id order.
            Return New SqlStatement("SELECT * FROM reg_status_history WHERE reg_id = ? ORDER BY regStatusHist_id", psRegID)
        End Function

        Public Function chkRegID(ByVal psRegID As String, ByVal psTable As String) As SqlStatement
            ' The caller's table name is quoted through sName, while the registration id is bound.
            ' The count comes back under NoOfRecord.
            Return New SqlStatement("SELECT COUNT(*) AS NoOfRecord FROM " & SqlStatement.sName(psTable) & " WHERE reg_id = ?", psRegID)
        End Function

        Public Function getConsPayID(ByVal psRegID As String, ByVal psTable As String) As SqlStatement
            ' This can return several rows when the table holds more than one row for the
            ' registration.
            Return New SqlStatement("SELECT pay_id FROM " & SqlStatement.sName(psTable) & " WHERE reg_id = ?", psRegID)
        End Function

        Public Function getPayDispSetting() As SqlStatement
            ' The setting name is fixed in the text, so no values are bound.
            Return "SELECT * FROM general_setting WHERE genSet_name = 'pay_disp'"
        End Function

        Public Function GetTaxDtl(ByVal psRegID As String) As SqlStatement
            ' Only the tax columns are read, in the same pay_id, pay_row order as GetPaymentList,
            ' so row n here matches row n there.
            Return New SqlStatement("SELECT pay_id, pay_tax_rate, pay_tax_name_tc, pay_tax_name_sc, pay_tax_name_en, pay_tax_amt, pay_excluded_tax " &
                                    "FROM payment WHERE reg_id = ? ORDER BY pay_id, pay_row", psRegID)
        End Function
#End Region

#Region "Writes"
        Public Function DeletePayDetail(ByVal psPayID As String) As SqlStatement
            ' This removes every detail line of the payment, payment and discount lines alike.
            Return New SqlStatement("DELETE FROM payment_detail WHERE pay_id = ?", psPayID)
        End Function

        Public Function DeletePayList(ByVal psPayID As String) As SqlStatement
            ' This removes every row of the payment, whatever its pay_row.
            Return New SqlStatement("DELETE FROM payment WHERE pay_id = ?", psPayID)
        End Function

        Public Function DeleteVoucher(ByVal psPayID As String) As SqlStatement
            ' This removes by payment, while VoidVoucher below marks by registration and keeps the
            ' rows.
            Return New SqlStatement("DELETE FROM voucher WHERE pay_id = ?", psPayID)
        End Function

        Public Function VoidVoucher(ByVal psRegID As String) As SqlStatement
            ' Every voucher of the registration is marked, across all its payments. Afterwards
            ' fetchVoucher returns none of them.
            Return New SqlStatement("UPDATE voucher SET voucher_void = 1 WHERE reg_id = ?", psRegID)
        End Function

        Public Function InsertPaymentList(ByVal psPayID As String, ByVal psPatID As String, ByVal psRegID As String, ByVal psStaffID As String,
                                          ByVal psStaffName As String, ByVal psCMPCode As String, ByVal pdvPaymentList As DataView,
                                          ByVal psCreateBy As String, ByVal pdtCreateDt As DateTime, ByVal piRow As Integer, ByVal psPayGrpName As String,
                                          ByVal piPayStatus As Integer, ByVal pdTotAmt As Double, ByVal pdProcAmt As Double) As SqlStatement
            ' The single staff name and group name fill the tc slots, and the sc and en slots get
            ' "". Payment in full, discount, refund, excluded tax, clean payment and
            ' saved-in-payment are all False or 0, and no payment method is given.
            Return InsertPaymentList_Full(psPayID, psPatID, psRegID, psStaffID, psStaffName, "", "", psCMPCode, pdvPaymentList, psCreateBy, pdtCreateDt, piRow,
                                          psPayGrpName, "", "", False, piPayStatus, pdTotAmt, 0, pdProcAmt, 0, 0, False, Nothing, False)
        End Function

        ''' <summary>
        ''' One row of the payment list view: its amount and tax come from the row, the rest from
        ''' the arguments.
        ''' </summary>
        Public Function InsertPaymentList_Full(ByVal psPayID As String, ByVal psPatID As String, ByVal psRegID As String, ByVal psStaffID As String,
                                               ByVal psStaffName_tc As String, ByVal psStaffName_sc As String, ByVal psStaffName_en As String,
                                               ByVal psCMPCode As String, ByVal pdvPaymentList As DataView, ByVal psCreateBy As String,
                                               ByVal pdtCreateDt As DateTime, ByVal piRow As Integer, ByVal psPayGrpName_tc As String,
                                               ByVal psPayGrpName_sc As String, ByVal psPayGrpName_en As String, ByVal pbPayFull As Boolean,
                                               ByVal piPayStatus As Integer, ByVal pdTotAmt As Double, ByVal pdDisctAmt As Double, ByVal pdProcAmt As Double,
                                               ByVal pdRefund As Double, ByVal pdExcludedTax As Double, ByVal pbCleanPayment As Boolean,
                                               ByVal pdrPaymentMethod As DataRow, ByVal pbSaveInPayment As Boolean) As SqlStatement
            ' piRow is both the view index read and the pay_row saved. Row n of the view, in its
            ' current sort, is therefore stored as pay_row n.
            With pdvPaymentList(piRow)
                ' The 30 placeholders match the 30 values column by column, so a new column needs
                ' both. With no payment method row, Nothing is passed and NewCommand binds it as
                ' DBNull.
                Return New SqlStatement("INSERT INTO payment (pay_id, pay_row, pat_id, reg_id, staff_id, pay_staff_tc, pay_staff_sc, pay_staff_en, cmp_code, " &
                                        "create_by, create_dt, payGrp_name_tc, payGrp_name_sc, payGrp_name_en, pay_full, pay_status, pay_total_amt, pay_disct_amt, " &
                                        "pay_proc_amt, pay_refund_amt, pay_excluded_tax, pay_clean, payMethod_id, pay_in_payment, pay_amt, pay_tax_rate, " &
                                        "pay_tax_name_tc, pay_tax_name_sc, pay_tax_name_en, pay_tax_amt) " &
                                        "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                        psPayID, piRow, psPatID, psRegID, psStaffID, psStaffName_tc, psStaffName_sc, psStaffName_en, psCMPCode,
                                        psCreateBy, pdtCreateDt, psPayGrpName_tc, psPayGrpName_sc, psPayGrpName_en, pbPayFull, piPayStatus, pdTotAmt, pdDisctAmt,
                                        pdProcAmt, pdRefund, pdExcludedTax, pbCleanPayment, If(pdrPaymentMethod Is Nothing, Nothing, pdrPaymentMethod("payMethod_id")),
                                        pbSaveInPayment, .Item("pay_amt"), .Item("pay_tax_rate"),
                                        .Item("pay_tax_name_tc"), .Item("pay_tax_name_sc"), .Item("pay_tax_name_en"), .Item("pay_tax_amt"))
            End With
        End Function

        ''' <summary>
        ''' One payment or discount line of the view; in prepayment mode it is saved as prepaid.
        ''' </summary>
        Public Function InsertPaymentDtl(ByVal psPayID As String, ByVal psPatID As String, ByVal psRegID As String, ByVal psStaffName As String,
                                         ByVal psCMPCode As String, ByVal pdvPaymentDtl As DataView, ByVal psCreateBy As String,
                                         ByVal pdtCreateDt As DateTime, ByVal piRow As Integer, ByVal pbPrePaymentMode As Boolean) As SqlStatement
            ' In prepayment mode payDtl_prepaid is saved as 1. That makes the line pass
            ' GetPaymentDtl's prepaid filter when it is loaded again in prepayment mode.
            ' psStaffName is saved as update_by.
            With pdvPaymentDtl(piRow)
                ' The 29 placeholders match the 29 values in column order. Every other value is
                ' read from the view row by column name, so the row must have all those columns.
                Return New SqlStatement("INSERT INTO payment_detail (pay_id, pat_id, reg_id, cmp_code, payDtl_id, payDtl_order, payDtl_type, payDtl_class, " &
                                        "payGrp_id, payItem_id, payDtl_name_tc, payDtl_name_sc, payDtl_name_en, payDtl_prepaid, payDtl_amt, payDtl_combined, " &
                                        "payDtl_discounted_amt, payDtl_prepaid_amt, payDtl_formula, payDtl_val, payDtl_subtotal, payDtl_original_amt, " &
                                        "payDtl_staff_tc, payDtl_staff_sc, payDtl_staff_en, patPack_id, create_by, create_dt, update_by) " &
                                        "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                        psPayID, psPatID, psRegID, psCMPCode, .Item("payDtl_id"), .Item("payDtl_order"), .Item("payDtl_type"), .Item("payDtl_class"),
                                        .Item("payGrp_id"), .Item("payItem_id"), .Item("payDtl_name_tc"), .Item("payDtl_name_sc"), .Item("payDtl_name_en"),
                                        IIf(pbPrePaymentMode, 1, .Item("payDtl_prepaid")), .Item("payDtl_amt"), .Item("payDtl_combined"),
                                        .Item("payDtl_discounted_amt"), .Item("payDtl_prepaid_amt"), .Item("payDtl_formula"), .Item("payDtl_val"),
                                        .Item("payDtl_subtotal"), .Item("payDtl_original_amt"), .Item("payDtl_staff_tc"), .Item("payDtl_staff_sc"),
                                        .Item("payDtl_staff_en"), .Item("patPack_id"), psCreateBy, pdtCreateDt, psStaffName)
            End With
        End Function

        Public Function UpdatePaymentColValue(ByVal psPayID As String, ByVal psColumn As String, ByVal psValue As String) As SqlStatement
            ' The column name is quoted as an identifier and the value is bound as text.
            Return New SqlStatement("UPDATE payment SET " & SqlStatement.sName(psColumn) & " = ? WHERE pay_id = ?", psValue, psPayID)
        End Function

        Public Function InsertPatientPack(ByVal psPayID As String, ByVal psPatID As String, ByVal psRegID As String, ByVal psStaffName As String,
                                          ByVal psCMPCode As String, ByVal pdvPatientPack As DataView, ByVal psCreateBy As String,
                                          ByVal pdtCreateDt As DateTime, ByVal piRow As Integer) As SqlStatement
            ' This overload hands the view's underlying DataRow to the overload below, so both
            ' save the same columns.
            Return InsertPatientPack(psPayID, psPatID, psRegID, psStaffName, psCMPCode, pdvPatientPack(piRow).Row, psCreateBy, pdtCreateDt)
        End Function

        Public Function InsertPatientPack(ByVal psPayID As String, ByVal psPatID As String, ByVal psRegID As String, ByVal psStaffName As String,
                                          ByVal psCMPCode As String, ByVal pdr As DataRow, ByVal psCreateBy As String, ByVal pdtCreateDt As DateTime) As SqlStatement
            ' patpack_id and the package fields come from the row, while the ids, creator and time
            ' come from the arguments: 18 values.
            Return New SqlStatement("INSERT INTO patient_package (patpack_id, pat_id, pay_id, reg_id, payGrp_id, patpack_pack_name_tc, patpack_pack_name_sc, " &
                                    "patpack_pack_name_en, patpack_packDtl_name_tc, patpack_packDtl_name_sc, patpack_packDtl_name_en, patpack_packDtl_amt, " &
                                    "patpack_used, patpack_total, patpack_expiry_dt, create_by, create_dt, update_by) " &
                                    "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                    pdr("patpack_id"), psPatID, psPayID, psRegID, pdr("payGrp_id"), pdr("patpack_pack_name_tc"), pdr("patpack_pack_name_sc"),
                                    pdr("patpack_pack_name_en"), pdr("patpack_packDtl_name_tc"), pdr("patpack_packDtl_name_sc"), pdr("patpack_packDtl_name_en"),
                                    pdr("patpack_packDtl_amt"), pdr("patpack_used"), pdr("patpack_total"), pdr("patpack_expiry_dt"), psCreateBy, pdtCreateDt, psStaffName)
        End Function

        Public Function UpdatePatientPack(ByVal psPayID As String, ByVal psPatID As String, ByVal psRegID As String, ByVal psStaffName As String,
                                          ByVal psCMPCode As String, ByVal pdr As DataRow, ByVal psCreateBy As String, ByVal pdtCreateDt As DateTime) As SqlStatement
            ' The WHERE reads the Original version of patpack_id, so a row whose id was edited
            ' still updates the stored record. A newly added row has no Original version, and
            ' reading it throws.
            Return New SqlStatement("UPDATE patient_package SET patpack_used = ?, patpack_total = ?, patpack_expiry_dt = ?, update_by = ?, update_dt = NOW() " &
                                    "WHERE patpack_id = ?", pdr("patpack_used"), pdr("patpack_total"), pdr("patpack_expiry_dt"), psStaffName,
                                    pdr("patpack_id", DataRowVersion.Original))
        End Function

        Public Function DeletePatientPack(ByVal psPayID As String, ByVal psPatID As String, ByVal psRegID As String, ByVal psStaffName As String,
                                          ByVal psCMPCode As String, ByVal pdr As DataRow, ByVal psCreateBy As String, ByVal pdtCreateDt As DateTime) As SqlStatement
            ' A row marked Deleted only allows reading its Original version, so the id is taken
            ' from that version.
            Return New SqlStatement("DELETE FROM patient_package WHERE patpack_id = ?", pdr("patpack_id", DataRowVersion.Original))
        End Function

        Public Function voidPayment(ByVal psPayID As String, ByVal psStaff_tc As String, ByVal psStaff_sc As String, ByVal psStaff_en As String,
                                    ByVal psReason As String) As SqlStatement
            ' The payment rows are kept and only marked void, with the staff names, reason and
            ' time of voiding.
            Return New SqlStatement("UPDATE payment SET pay_void = 1, pay_void_staff_tc = ?, pay_void_staff_sc = ?, pay_void_staff_en = ?, " &
                                    "pay_void_reason = ?, pay_void_dt = NOW() WHERE pay_id = ?", psStaff_tc, psStaff_sc, psStaff_en, psReason, psPayID)
        End Function

        ''' <summary>
        ''' Gives back piCount uses of the patient's packages of the group.
        ''' </summary>
        Public Function updatePatpack(ByVal psPatID As String, ByVal piPayGrpID As Integer, ByVal psStaffName As String, ByVal piCount As Integer) As SqlStatement
            ' piCount is added to patpack_used of every package the patient holds in the group.
            ' For example, used 3 with piCount 1 becomes 4, and a negative count lowers it.
            Return New SqlStatement("UPDATE patient_package SET patpack_used = patpack_used + ?, update_by = ?, update_dt = NOW() " &
                                    "WHERE pat_id = ? AND payGrp_id = ?", piCount, psStaffName, psPatID, piPayGrpID)
        End Function

        Public Function deletePatPack(ByVal psPatID As String, ByVal piPayGrpID As Integer) As SqlStatement
            ' Every package of the patient in that group is removed, whatever its use count.
            Return New SqlStatement("DELETE FROM patient_package WHERE pat_id = ? AND payGrp_id = ?", psPatID, piPayGrpID)
        End Function

        Public Function ucRegistration_updateOrder(ByVal psRegID As String, ByVal psColumn As String, ByVal piOrder As Integer) As SqlStatement
            ' The column to set is chosen by the caller and quoted, while the order value and
            ' registration id are bound.
            Return New SqlStatement("UPDATE registration SET " & SqlStatement.sName(psColumn) & " = ? WHERE reg_id = ?", piOrder, psRegID)
        End Function

        Public Function ucPayment_UpdateStatus(ByVal psRegID As String, ByVal piStatusID As Integer, ByVal psStaffName As String) As SqlStatement
            ' Only the current status changes here; ucPayment_InsertStatus writes the history row.
            Return New SqlStatement("UPDATE registration SET regStatus_id = ?, update_by = ?, update_dt = NOW() WHERE reg_id = ?", piStatusID, psStaffName, psRegID)
        End Function

        Public Function ucPayment_InsertStatus(ByVal psRegID As String, ByVal piStatusID As Integer) As SqlStatement
            ' Only the registration and status are written; the other columns take the table's
            ' defaults.
            Return New SqlStatement("INSERT INTO reg_status_history (reg_id, regStatus_id) VALUES (?, ?)", psRegID, piStatusID)
        End Function

        ''' <summary>
        ''' Puts the registration back to piStatusID and clears the statuses kept for it.
        ''' </summary>
        Public Function RollBackStatus(ByVal psRegID As String, ByVal piStatusID As Integer, ByVal psStaffName As String) As SqlStatement
            ' Two statements go through in one command, and the values bind in order: status,
            ' staff, registration id, then the registration id again for the DELETE.
            Return New SqlStatement("UPDATE registration SET regStatus_id = ?, update_by = ?, update_dt = NOW() WHERE reg_id = ?; " &
                                    "DELETE FROM reg_status_history WHERE reg_id = ?", piStatusID, psStaffName, psRegID, psRegID)
        End Function

        Public Function InsertVoucher(ByVal pdr As DataRow) As SqlStatement
            ' The row must carry reg_id, pay_id, pat_id, voucherItem_id, voucher_amt and
            ' create_by. create_dt is taken from the server's NOW().
            Return New SqlStatement("INSERT INTO voucher (reg_id, pay_id, pat_id, voucherItem_id, voucher_amt, create_by, create_dt) VALUES (?, ?, ?, ?, ?, ?, NOW())",
                                    pdr("reg_id"), pdr("pay_id"), pdr("pat_id"), pdr("voucherItem_id"), pdr("voucher_amt"), pdr("create_by"))
        End Function
#End Region

    End Class
End Namespace
