' Runs payment-screen database work through the Database wrapper, using statements built by
' clsSQL, and edits in-memory payment, discount, voucher and package-history tables. Statement
' methods return True only when bExNonQuery succeeds; caught exceptions go to ErrorLog and become
' False, 0, "" or Nothing. Several methods replace the shared db field, and updateOrder,
' updateStatus, RollbackStatus and updatePrePaid execute through whatever that field holds at the
' time. The amount logic in bUpdatePaySubTotal and addDisctItem reads the same payDtl_formula and
' payDtl_val columns, and the configured precision comes from dRounding.
Imports System.Data
Imports System.Windows.Forms
Imports DLL_Connection
Imports DLL_Error_Log
Imports DLL_SQL
Imports DLL_Others

Partial Public Class clsPayment

    ''' <summary>
    ''' psColumn is passed to the clsSQL builder unchanged. The statement runs on the shared db
    ''' field, so that field must already hold a Database.
    ''' </summary>
    Public Function updateOrder(ByVal psRegID As String, ByVal psColumn As String, ByVal piOrder As Integer) As Boolean
        Try
            If Not db.bExNonQuery(clsSQL.ucRegistration_updateOrder(psRegID, psColumn, piOrder), True, "", "tcma") Then
                Return False
            End If

            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each call builds a fresh Database from the location query. A caller must allow for Nothing,
    ''' which comes back after an exception.
    ''' </summary>
    Public Function refreshLocationID() As Database
        Try
            Dim dbtemp As New Database(clsSQL.fetchLocation)
            Return dbtemp
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only rows with payDtl_prepaid = 1 change. A formula containing "*" multiplies, and one
    ''' containing "-" subtracts. For example, amt 100, val 0.85 and prepaid 20 give discounted 85
    ''' and subtotal 65. With "-" and val 10, the same row gives 90 and 70.
    ''' </summary>
    Public Sub bUpdatePaySubTotal(ByVal pdvPaymentDtl As DataView, ByVal pbPrePaymentMode As Boolean)
        For i As Integer = 0 To pdvPaymentDtl.Count - 1
            With pdvPaymentDtl(i)
                If .Item("payDtl_prepaid") = 1 Then
                    If .Item("payDtl_formula").ToString.IndexOf("*") > -1 Then
                        .Item("payDtl_discounted_amt") = Format(dRounding(.Item("payDtl_amt").ToString * .Item("payDtl_val")), sCostDoubleFormat)
                        .Item("payDtl_subtotal") = Format((dRounding(.Item("payDtl_amt").ToString * .Item("payDtl_val"))) - .Item("payDtl_prepaid_amt"), sCostDoubleFormat)
                    ElseIf .Item("payDtl_formula").ToString.IndexOf("-") > -1 Then
                        .Item("payDtl_discounted_amt") = Format(dRounding(.Item("payDtl_amt") - .Item("payDtl_val")), sCostDoubleFormat)
                        .Item("payDtl_subtotal") = Format((dRounding(.Item("payDtl_amt") - .Item("payDtl_val"))) - .Item("payDtl_prepaid_amt"), sCostDoubleFormat)
                    End If

                    ' This runs even when neither formula branch matched, so an existing subtotal
                    ' is still re-rounded and reformatted.
                    .Item("payDtl_subtotal") = Format(dRounding(.Item("payDtl_subtotal")), sCostDoubleFormat)
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' A candidate key is redrawn while payment.pay_id already holds it, with at most 50 redraws.
    ''' The candidate current when the loop ends is returned without a further check. This local db
    ''' shadows the shared field.
    ''' </summary>
    Public Function generatePaymentID() As String
        Dim db As New Database
        Dim sID As String = ""

        Dim count As Integer = 0
        Try
            sID = db.sGetPrimaryKey("pay_id", "")
            While db.bHasPrimaryKey("payment", "pay_id", sID) And count < 50
                sID = db.sGetPrimaryKey("pay_id", "")
                count = count + 1
            End While

            Return sID
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' When the first query's pay_id reads as 0, the method returns False and leaves psPayNo
    ''' untouched. Otherwise psPayNo is filled from a second query.
    ''' </summary>
    Public Function bChkEdit(ByVal sRegNo As String, ByRef psPayNo As String) As Boolean
        Try
            Dim dbTemp As New Database

            If dbTemp.sExReader(clsSQL.CheckPK(sRegNo), "pay_id") = 0 Then
                Return False
            Else
                psPayNo = dbTemp.sExReader(clsSQL.GetReEditPK(sRegNo), "pay_id")
                Return True
            End If
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The shared db field is replaced by the list result. On MySQL each row's Chinese and English
    ''' patient names are decrypted in place with the encryptKey field. Other server types return
    ''' rows as fetched.
    ''' </summary>
    Public Function RefreshucPaymentList(ByVal pbShowAll As Boolean, ByVal psEncryptKey As String, Optional ByVal piPayDisp As Integer = 0) As Database
        db = New Database(clsSQL.ucPayment_RefreshList(pbShowAll, encryptKey, piPayDisp))
        Select Case dbType
            Case DB_SERVER_TYPE.MYSQL
                If db.DataView.Count > 0 Then
                    For i As Integer = 0 To db.DataView.Count - 1
                        db.DataView.Item(i)("pat_chi_name") = GridHelper.AES_Decrypt(db.DataView.Item(i)("pat_chi_name"), encryptKey)
                        db.DataView.Item(i)("pat_eng_name") = GridHelper.AES_Decrypt(db.DataView.Item(i)("pat_eng_name"), encryptKey)
                    Next
                End If

        End Select

        Return db


    End Function

    ''' <summary>
    ''' The shared db field is replaced as well as returned.
    ''' </summary>
    Public Function GetTempStatusID(ByVal sRegNo As String) As Database
        db = New Database(clsSQL.ucPayment_GetTempStatus(sRegNo))
        Return db

    End Function
    ''' <summary>
    ''' The status is regStatus_id from the last row of the view, so row order from the query
    ''' decides the result. No rows, or any exception, yields 5.
    ''' </summary>
    Public Function GetTempStatus(ByVal psRegNo As String) As Integer

        Try


            Dim db As New Database
            db = GetTempStatusID(psRegNo)
            If db.DataView.Count > 0 Then
                GetTempStatus = db.DataView.Item(db.DataView.Count - 1).Item("regStatus_id")

            Else

                GetTempStatus = 5
            End If
        Catch ex As Exception
            GetTempStatus = 5
        End Try


    End Function

    Public Function updateStatus(ByVal sRegNo As String, ByVal iCurrentStatus As Integer, ByVal sStaffName As String) As Boolean
        Try
            If Not db.bExNonQuery(clsSQL.ucPayment_UpdateStatus((sRegNo), iCurrentStatus, sStaffName), True, "", "tcma") Then
                Return False
            End If

            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The statement is run by constructing a Database, and that object replaces the shared db
    ''' field.
    ''' </summary>
    Public Function insertTempStatus(ByVal sRegNo As String, ByVal iStatusID As Integer) As Database
        db = New Database(clsSQL.ucPayment_InsertStatus((sRegNo), iStatusID))
        Return db
    End Function
    Public Function RollbackStatus(ByVal sRegNo As String, ByVal iStatusID As Integer, ByVal sStaffName As String) As Boolean

        Try
            If Not db.bExNonQuery(clsSQL.RollBackStatus(sRegNo, iStatusID, sStaffName), True, "", "tcma") Then
                Return False
            End If

            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Each value has backslashes doubled before single quotes are doubled. For example, O'Neil
    ''' becomes O''Neil inside the quoted literal. The update also sets reg_prepaid to 1 and stamps
    ''' update_dt with the server's NOW().
    ''' </summary>
    Public Function updatePrePaid(ByVal sRegNo As String, ByVal sStaffName As String) As Boolean

        Try
            If Not db.bExNonQuery(("UPDATE registration SET reg_prepaid = 1, update_by = '" & Replace(Replace(sStaffName, "\", "\\"), "'", "''") & "', update_dt = NOW() WHERE reg_id = '" & Replace(Replace(sRegNo, "\", "\\"), "'", "''") & "'"), True, "", "tcma") Then
                Return False
            End If

            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Units are matched in traditional, simplified and English spellings. One qian counts as 3 g,
    ''' and concentrated grams are grams divided by pdRatio. For example, 9 g gives 3 qian, and 6 g
    ''' with ratio 2 gives 3 g(Conc.). Unknown or same-unit pairs return pdQTY. Double division by a
    ''' zero ratio yields Infinity or NaN rather than throwing.
    ''' </summary>
    Public Function UnitConversion(ByVal pdQTY As Double, ByVal pdRatio As Double, ByVal psFrom As String, ByVal psTo As String)
        UnitConversion = 0
        Select Case psFrom
            Case "克", "g"
                Select Case psTo
                    Case "克(濃)", "克(浓)", "g(Conc.)"
                        UnitConversion = pdQTY / pdRatio
                    Case "錢", "钱", "qian"
                        UnitConversion = pdQTY / 3
                    Case Else
                        UnitConversion = pdQTY
                End Select
            Case "克(濃)", "克(浓)", "g(Conc.)"
                Select Case psTo
                    Case "克", "g"
                        UnitConversion = pdQTY * pdRatio
                    Case "錢", "钱", "qian"
                        UnitConversion = (pdQTY / 3) * pdRatio
                    Case Else
                        UnitConversion = pdQTY
                End Select
            Case "錢", "钱", "qian"
                Select Case psTo
                    Case "克(濃)", "克(浓)", "g(Conc.)"
                        ' For example, 2 qian is 6 g, which becomes 2 g(Conc.) at ratio 3.
                        UnitConversion = (pdQTY * 3) / pdRatio
                    Case "克", "g"
                        UnitConversion = (pdQTY * 3)
                    Case Else
                        UnitConversion = pdQTY
                End Select
            Case Else
                UnitConversion = pdQTY
        End Select

    End Function

    ''' <summary>
    ''' Rows are inserted in table order through pdbSave. The first failure shows a critical message
    ''' box and returns False, and later rows are not attempted. An empty table returns True.
    ''' </summary>
    Public Function SaveVoucher(ByVal pdtVoucher As DataTable, ByVal pbUseVoucher As Boolean, ByVal pdbSave As Database) As Boolean

        For i As Integer = 0 To pdtVoucher.Rows.Count - 1
            If Not pdbSave.bExNonQuery(clsSQL.InsertVoucher(pdtVoucher.Rows(i)), True, "", "tcma") Then
                MsgBox("儲存失敗", MsgBoxStyle.Critical, "錯誤")
                Return False
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' This behaves like SaveVoucher but stops silently on the first failed insert.
    ''' </summary>
    Public Function InsertVoucher(ByVal pdtVoucher As DataTable, ByVal pdbSave As Database) As Boolean

        For i As Integer = 0 To pdtVoucher.Rows.Count - 1
            If Not pdbSave.bExNonQuery(clsSQL.InsertVoucher(pdtVoucher.Rows(i)), True, "", "tcma") Then
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' The result of bExNonQuery is returned directly, so any exception reaches the caller.
    ''' </summary>
    Public Function bVoidVoucher(ByVal pdb As Database, ByVal psRegID As String) As Boolean

        Return pdb.bExNonQuery(clsSQL.VoidVoucher(psRegID), True, "", "tcma")

    End Function

    ''' <summary>
    ''' The record count read for the registration is converted to Integer on assignment. Any
    ''' exception returns 0.
    ''' </summary>
    Public Function chkRegID(ByVal psRegID As String) As Integer
        Try
            Dim dbTmp As New Database
            chkRegID = dbTmp.sExReader(clsSQL.chkRegID(psRegID, "payment"), "NoOfRecord")
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The pay_id read is converted to Integer, and any exception returns 0.
    ''' </summary>
    Public Function getPayID(ByVal psRegID As String) As Integer
        Try
            Dim dbTmp As New Database
            getPayID = dbTmp.sExReader(clsSQL.getConsPayID(psRegID, "payment"), "pay_id")
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The result is False only when a setting row exists and its genSet_val differs from
    ''' piCurrSetting. A missing row counts as a match.
    ''' </summary>
    Public Function GetPayDispSetting(ByVal piCurrSetting As Integer) As Boolean

        Dim dbTemp As New Database((clsSQL.getPayDispSetting))

        Dim dt As DataTable = dbTemp.DataTable.Copy
        If dt.Rows.Count > 0 Then
            If dt.Rows(0).Item("genSet_val") <> piCurrSetting Then
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' In the China build the amount is formatted with sCostDoubleFormat and converted back to
    ''' Double. When iRounding is 0 the value is rounded to a whole number away from zero, so 2.5
    ''' gives 3 and -2.5 gives -3. With bRounddown it is floored first, so 2.7 gives 2 and -2.3
    ''' gives -3. Any other iRounding keeps one decimal, so 2.25 gives 2.3, and bRounddown is not
    ''' applied.
    ''' </summary>
    Public Function dRounding(ByVal dAmt As Double, Optional ByVal bRounddown As Boolean = False) As Double
        dRounding = 0

        If isChinaVer Then
            Return Format(dAmt, sCostDoubleFormat)
        End If

        If iRounding = 0 Then
            If bRounddown Then
                dAmt = Math.Floor(dAmt)
            End If
            Return Math.Round(dAmt, 0, MidpointRounding.AwayFromZero)
        Else
            Return Math.Round(dAmt, 1, MidpointRounding.AwayFromZero)
        End If

    End Function

    Public Function GetTaxDtl(ByVal psRegNo As String) As DataTable
        Dim db As Database = New Database(clsSQL.GetTaxDtl(psRegNo))
        Return db.DataTable
    End Function

    Public Sub addVoucherItemColumn(ByVal pgrd As DataGridView, ByRef dtVoucherItem As DataTable)

        ' Unbinding first lets the column set be rebuilt before the new table is attached.
        If Not pgrd Is Nothing Then
            pgrd.DataSource = Nothing
        End If

        Try
            ' Only the name column for the current language gets width 150, and most other columns
            ' get width 0. An msLang other than tc, sc or en adds no columns, but the grid is
            ' still rebound.
            Select Case msLang
                Case "tc"
                    GridHelper.addColumn(pgrd, "編號", "voucherItem_id", 0)
                    GridHelper.addColumn(pgrd, "次序", "voucherItem_order", 0)
                    GridHelper.addColumn(pgrd, "名稱(中)", "voucherItem_name_tc", 150)
                    GridHelper.addColumn(pgrd, "名稱", "voucherItem_name_sc", 0)
                    GridHelper.addColumn(pgrd, "名稱(英)", "voucherItem_name_en", 0)
                    GridHelper.addColumn(pgrd, "金額", "voucherItem_val", 50, , , , , sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight)
                    GridHelper.addColumn(pgrd, "狀態", "voucherItem_status", 50)
                    GridHelper.addColumn(pgrd, "", "location_id", 0)
                    GridHelper.addColumn(pgrd, "", "create_by", 0)
                    GridHelper.addColumn(pgrd, "", "create_dt", 0)
                    GridHelper.addColumn(pgrd, "", "update_by", 0)
                    GridHelper.addColumn(pgrd, "", "update_dt", 0)

                Case "sc"
                    GridHelper.addColumn(pgrd, "编号", "voucherItem_id", 0)
                    GridHelper.addColumn(pgrd, "次序", "voucherItem_order", 0)
                    GridHelper.addColumn(pgrd, "名称", "voucherItem_name_tc", 0)
                    GridHelper.addColumn(pgrd, "名称(中)", "voucherItem_name_sc", 150)
                    GridHelper.addColumn(pgrd, "名称(英)", "voucherItem_name_en", 0)
                    GridHelper.addColumn(pgrd, "金额", "voucherItem_val", 50, , , , , sCostDoubleFormat)
                    GridHelper.addColumn(pgrd, "状态", "voucherItem_status", 50)
                    GridHelper.addColumn(pgrd, "", "location_id", 0)
                    GridHelper.addColumn(pgrd, "", "create_by", 0)
                    GridHelper.addColumn(pgrd, "", "create_dt", 0)
                    GridHelper.addColumn(pgrd, "", "update_by", 0)
                    GridHelper.addColumn(pgrd, "", "update_dt", 0)

                Case "en"
                    GridHelper.addColumn(pgrd, "編號", "voucherItem_id", 0)
                    GridHelper.addColumn(pgrd, "次序", "voucherItem_order", 0)
                    GridHelper.addColumn(pgrd, "Name(Chi)", "voucherItem_name_tc", 0)
                    GridHelper.addColumn(pgrd, "名稱", "voucherItem_name_sc", 0)
                    GridHelper.addColumn(pgrd, "Name(Eng)", "voucherItem_name_en", 150)
                    GridHelper.addColumn(pgrd, "Amt.", "voucherItem_val", 50, , , , , sCostDoubleFormat)
                    GridHelper.addColumn(pgrd, "Status", "voucherItem_status", 50)
                    GridHelper.addColumn(pgrd, "", "location_id", 0)
                    GridHelper.addColumn(pgrd, "", "create_by", 0)
                    GridHelper.addColumn(pgrd, "", "create_dt", 0)
                    GridHelper.addColumn(pgrd, "", "update_by", 0)
                    GridHelper.addColumn(pgrd, "", "update_dt", 0)

            End Select

            ' Every voucher_item row is loaded in voucherItem_order order, and the ByRef
            ' dtVoucherItem hands that same table back to the caller.
            Dim dbTemp As Database = New Database("SELECT * FROM voucher_item order by voucherItem_order")
            dtVoucherItem = dbTemp.DataTable

            pgrd.DataSource = dtVoucherItem

        Catch ex As Exception
            ErrorLog.errLog(ex, "")
        End Try
    End Sub

    Public Sub addDisctItem(ByVal psPayNo As String, ByVal dvPaymentDtl As DataView, ByVal dvDiscountDtl As DataView, ByVal pdrDistItem As DataRow, ByVal pbPrePaymentMode As Boolean, ByVal psStaffTcName As String, ByVal psStaffScName As String, ByVal psStaffEnName As String)

        Try
            ' Compute returns DBNull for an empty table, which is treated as 0 here.
            Dim sPayMax As String = IIf(dvPaymentDtl.Table.Compute("MAX(payDtl_ID)", String.Empty) Is Convert.DBNull, 0, dvPaymentDtl.Table.Compute("MAX(payDtl_ID)", String.Empty))
            Dim sDisctMax As String = IIf(dvDiscountDtl.Table.Compute("MAX(payDtl_ID)", String.Empty) Is Convert.DBNull, 0, dvDiscountDtl.Table.Compute("MAX(payDtl_ID)", String.Empty))

            ' The new id is one more than the largest payDtl_ID across both tables, so payment and
            ' discount rows never share an id. For example, maxima of 4 and 6 give id 7.
            Dim iMax As Integer = Math.Max(CInt(sPayMax), CInt(sDisctMax))

            Dim drNew As DataRow
            drNew = dvDiscountDtl.Table.NewRow
            With drNew
                .Item("pay_id") = psPayNo
                .Item("payDtl_id") = iMax + 1
                .Item("payDtl_order") = iMax + 1
                .Item("payDtl_type") = pdrDistItem.Item("payDisct_name_tc")
                .Item("payDtl_class") = "DISCOUNT"
                .Item("payGrp_id") = pdrDistItem.Item("payGrp_id")
                .Item("payItem_id") = pdrDistItem.Item("payDisct_id")
                .Item("payDtl_name_tc") = pdrDistItem.Item("payDisct_name_tc")
                .Item("payDtl_name_sc") = pdrDistItem.Item("payDisct_name_sc")
                .Item("payDtl_name_en") = pdrDistItem.Item("payDisct_name_en")
                .Item("payDtl_amt") = 0
                .Item("payDtl_formula") = pdrDistItem.Item("payDisct_formula")
                .Item("payDtl_val") = pdrDistItem.Item("payDisct_val")


                If .Item("payDtl_formula").ToString.IndexOf("*") > -1 Then

                    ' A multiplying value is shown as a percentage, so 0.85 becomes "85.0%".
                    .Item("payDtl_combined") = Format(.Item("payDtl_val") * 100, "####0.0") & "%"

                ElseIf .Item("payDtl_formula").ToString.IndexOf("-") > -1 Then
                    ' The "-" is a literal in the format string, so the value is shown with a
                    ' leading minus sign.
                    .Item("payDtl_combined") = Format(.Item("payDtl_val"), "-" & sCostDoubleFormat)
                End If

                .Item("payDtl_prepaid") = pbPrePaymentMode
                .Item("payDtl_prepaid_amt") = 0
                ' The subtotal is left empty, and the amount is 0 until a later calculation fills
                ' them.
                .Item("payDtl_subtotal") = ""
                .Item("payDtl_staff_tc") = psStaffTcName
                .Item("payDtl_staff_sc") = psStaffScName
                .Item("payDtl_staff_en") = psStaffEnName

            End With
            dvDiscountDtl.Table.Rows.Add(drNew)
            ' payDtl_order is renumbered 1 to n in view order, which overwrites the iMax + 1 set
            ' above.
            For i As Integer = 0 To dvDiscountDtl.Count - 1
                dvDiscountDtl(i)("payDtl_order") = i + 1
            Next
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' The row is only added to pdtPackHist and is not written to the database here. The package
    ''' ids come from pdr's patPack_id and payDtl_id, with used set to 1 and psPayId recorded as the
    ''' using payment.
    ''' </summary>
    Public Sub addPackHist(ByVal psPatId As String, ByVal psRegId As String, ByVal psPayId As String, ByVal psLocationId As String, ByVal pdr As DataRow, ByVal pdtPackHist As DataTable)
        Dim drNew As DataRow

        drNew = pdtPackHist.NewRow
        drNew.Item("packHist_pat_id") = psPatId
        drNew.Item("packHist_reg_id") = psRegId
        drNew.Item("packHist_pay_id") = pdr.Item("pay_id")
        drNew.Item("packHist_pack_id") = pdr.Item("patPack_id")
        drNew.Item("packHist_packDtl_id") = pdr.Item("payDtl_id")
        drNew.Item("packHist_pack_name_tc") = pdr.Item("patpack_pack_name_tc")
        drNew.Item("packHist_pack_name_sc") = pdr.Item("patpack_pack_name_sc")
        drNew.Item("packHist_pack_name_en") = pdr.Item("patpack_pack_name_en")
        drNew.Item("packHist_packDtl_name_tc") = pdr.Item("patpack_packDtl_name_tc")
        drNew.Item("packHist_packDtl_name_sc") = pdr.Item("patpack_packDtl_name_sc")
        drNew.Item("packHist_packDtl_name_en") = pdr.Item("patpack_packDtl_name_en")
        drNew.Item("packHist_used") = 1
        drNew.Item("packHist_used_pay_id") = psPayId
        drNew.Item("location_id") = psLocationId

        pdtPackHist.Rows.Add(drNew)

    End Sub
    Public Sub removePackHist(ByVal psPatId As String, ByVal psRegId As String, ByVal psPayId As String, ByVal pdr As DataRow, ByVal pdtPackHist As DataTable)
        ' The match is on the using payment and on pdr's payGrp_id and payItem_id, so pdr must
        ' carry the package and package-detail ids in those columns. The values are concatenated
        ' into the filter expression.
        Dim drFound() As DataRow = pdtPackHist.Select("packHist_used_pay_id = '" & psPayId & "' AND packHist_pack_id = '" & pdr.Item("payGrp_id") & "'" & " AND packHist_packDtl_id = '" & pdr.Item("payItem_id") & "'" & " AND packHist_used = 1")
        For Each p As DataRow In drFound

            ' Only the first match is deleted. DataRow.Delete removes a row that was added since
            ' the last AcceptChanges and marks any other row as Deleted.
            p.Delete()
            Exit For
        Next
    End Sub

End Class
