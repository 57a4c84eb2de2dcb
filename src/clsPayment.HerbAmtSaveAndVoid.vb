' Recomputes herb-related charges on payment detail rows from prescription data, and writes
' payment, detail, discount and patient-package records through clsSQL statements run on a
' Database supplied by the caller. UpdateHerbAmt works only in memory. It reads the cost settings
' once, then walks the detail view in four passes keyed by payDtl_type, overwriting payDtl_amt and
' recomputing payDtl_subtotal. Full_SavePayment inserts list rows before detail and discount rows.
' The save, delete and void methods return False at the first statement that fails and do not undo
' statements already run. Several methods reset or change RowFilter on the views they receive, and
' callers see those filters afterwards.
Imports DLL_SQL
Imports DLL_Connection
Imports DLL_Error_Log
Imports DLL_DataManagement

Partial Public Class clsPayment
#Region "Update Payment data to related modules"
    ''' <summary>
    ''' For each detail row, each pass finds the payment-item rows with the same payGrp_id and
    ''' payItem_id. Their herb cost setting chooses which prescription helper prices the row. Both
    ''' pdvPaymentDtl and pdvPayment keep the last RowFilter set here. An exception is logged and
    ''' ends the method, and changes already written to earlier rows stay.
    ''' </summary>
    Public Sub UpdateHerbAmt(ByVal pdvPayment As DataView, ByVal pdvPaymentDtl As DataView, ByVal pdvPresList As DataView, _
                             ByVal pdvPresDetail As DataView, ByVal pdMinusDay As Double, ByVal pdvItemList As DataTable, _
                             ByVal piAddonMethod As Integer, ByVal psLocationID As String)
        Dim dtHerbCostItem As DataTable = Nothing
        Dim dtPresPay As DataTable = Nothing

        ' dtMethod supplies the herbCostItem rows that are looked up by name below. dtPresPay is
        ' handed to the daily, net-weight, cost and additional-item helpers.
        Dim clsPreset As New clsDMPresPayment(msLang, miGuard, psLocationID)
        Try
            clsPreset.fetchPresPaySetting(Nothing, Nothing)
            dtHerbCostItem = clsPreset.dtMethod
            dtPresPay = clsPreset.dtPresPay

            ' The Count test uses whatever RowFilter pdvPaymentDtl carries on entry. When that
            ' count is zero no pass runs, even if rows of the listed types exist under another
            ' filter.
            If pdvPaymentDtl.Count > 0 Then
                pdvPaymentDtl.RowFilter = "payDtl_type = '藥費'"
                Dim iGrpID, iItemID As Integer
                For i As Integer = 0 To pdvPaymentDtl.Count - 1
                    iGrpID = CInt(pdvPaymentDtl(i)("payGrp_id"))
                    iItemID = CInt(pdvPaymentDtl(i)("payItem_id"))
                    Dim iHerbCostItem As Integer = 0
                    ' The payment row is found on the whole table, ignoring pdvPayment's current
                    ' filter. Its payItem_herb_cost_setting_tc is matched against
                    ' herbCostItem_name_tc to get herbCostItem_id, and with no matching cost item
                    ' the id stays 0. If no payment row has this group and item, indexing (0)
                    ' throws and the Catch ends the method.
                    If dtHerbCostItem.Select("herbCostItem_name_tc = '" & pdvPayment.Table.Select("payGrp_id = '" & iGrpID & "' AND payItem_id = '" & iItemID & "'")(0)("payItem_herb_cost_setting_tc") & "'").Length > 0 Then
                        iHerbCostItem = dtHerbCostItem.Select("herbCostItem_name_tc = '" & pdvPayment.Table.Select("payGrp_id = '" & iGrpID & "' AND payItem_id = '" & iItemID & "'")(0)("payItem_herb_cost_setting_tc") & "'")(0)("herbCostItem_id")
                    End If
                    ' Only rows that have a herb cost setting and are not of type 'Package' take
                    ' part. When none match, this detail row is left entirely unchanged, subtotal
                    ' included.
                    pdvPayment.RowFilter = "payGrp_id = '" & pdvPaymentDtl(i)("payGrp_id") & "' and payItem_id = '" & pdvPaymentDtl(i)("payItem_id") & "' " _
                            & "and payItem_herb_cost_setting_tc is not null and payItem_type_en <> 'Package' "
                    If pdvPayment.Count > 0 Then
                        With pdvPaymentDtl(i)
                            For index As Integer = 0 To pdvPayment.Count - 1
                                ' Each matching payment row overwrites payDtl_amt in turn, so with
                                ' several matches the last one with a recognised setting decides
                                ' the amount. A setting outside these four cases leaves the amount
                                ' and prepaid amount as they were, though the subtotal below is
                                ' still recomputed. '配藥價' receives copies of the tables, so any
                                ' change that helper makes to them stays out of the caller's data.
                                Select Case pdvPayment(index)("payItem_herb_cost_setting_tc")
                                    Case "天數"
                                        .Item("payDtl_prepaid_amt") = 0
                                        .Item("payDtl_amt") = GetPresDailyCost(iGrpID, iHerbCostItem, pdvPresList.Table, pdvPresDetail.Table, dtPresPay, pdvItemList, 0)
                                    Case "配藥價"
                                        .Item("payDtl_prepaid_amt") = 0
                                        .Item("payDtl_amt") = GetPresWeightCost(pdvPresList.Table.Copy(), pdvPresDetail.Table.Copy(), pdvItemList.Copy(), 0)
                                    Case "淨重"
                                        .Item("payDtl_prepaid_amt") = 0
                                        .Item("payDtl_amt") = GetPresNetWeight(iGrpID, iHerbCostItem, pdvPresList.Table, pdvPresDetail.Table, pdvItemList, dtPresPay)
                                    Case "成本價"
                                        .Item("payDtl_prepaid_amt") = 0
                                        .Item("payDtl_amt") = GetPresCost(iGrpID, iHerbCostItem, pdvPresList.Table, pdvPresDetail.Table, pdvItemList, dtPresPay)
                                End Select
                            Next
                            ' The formula text only chooses the operator. Any '*' means amount
                            ' times payDtl_val; otherwise any '-' means amount minus payDtl_val; a
                            ' formula with neither leaves payDtl_subtotal untouched. For example,
                            ' amount 12.5, value 3 and formula 'a*b' give 37.5, formatted with
                            ' sCostDoubleFormat before being stored.
                            If .Item("payDtl_formula").ToString.IndexOf("*") > -1 Then
                                ' payDtl_amt is turned into a string and then multiplied, which
                                ' relies on Visual Basic converting numeric text implicitly. A
                                ' non-numeric amount throws, and the Catch ends the method.
                                .Item("payDtl_subtotal") = Format(.Item("payDtl_amt").ToString * .Item("payDtl_val"), sCostDoubleFormat)
                            ElseIf .Item("payDtl_formula").ToString.IndexOf("-") > -1 Then
                                .Item("payDtl_subtotal") = Format(.Item("payDtl_amt") - .Item("payDtl_val"), sCostDoubleFormat)
                            End If
                        End With
                    End If
                Next

                ' In this pass the amount depends only on the item's unit cost and the
                ' prescription days; no herb cost setting is consulted.
                pdvPaymentDtl.RowFilter = "payDtl_type = '額外藥費'"
                For i As Integer = 0 To pdvPaymentDtl.Count - 1
                    ' The herb days of the first '診金連藥費' row, or 0 when the payment table has none.
                    Dim iHerbMaxDay As Integer = 0
                    If pdvPayment.Table.Select("payItem_type_tc = '診金連藥費'").Length > 0 Then iHerbMaxDay = pdvPayment.Table.Select("payItem_type_tc = '診金連藥費'")(0)("payItem_herb_day").ToString
                    ' Unlike the '藥費' pass, rows without a herb cost setting also match here.
                    pdvPayment.RowFilter = "payGrp_id = '" & pdvPaymentDtl(i)("payGrp_id") & "' and payItem_id = '" & pdvPaymentDtl(i)("payItem_id") & "' " _
                        & "and payItem_type_en <> 'Package' "
                    If pdvPayment.Count > 0 Then
                        With pdvPaymentDtl(i)
                            For index As Integer = 0 To pdvPayment.Count - 1
                                .Item("payDtl_prepaid_amt") = 0
                                ' The charged days are GetPresDay minus pdMinusDay, floored at 0.
                                ' Cost 5 with 7 days and pdMinusDay 2 gives 25, while 1 day and
                                ' pdMinusDay 2 gives 0. IIf evaluates both branches, so GetPresDay
                                ' runs twice per row.
                                .Item("payDtl_amt") = pdvPayment(index)("payItem_cost") * IIf(GetPresDay(pdvPresList.Table, "") - pdMinusDay < 0, 0, GetPresDay(pdvPresList.Table, "") - pdMinusDay)
                            Next
                            If .Item("payDtl_formula").ToString.IndexOf("*") > -1 Then
                                .Item("payDtl_subtotal") = Format(.Item("payDtl_amt").ToString * .Item("payDtl_val"), sCostDoubleFormat)
                            ElseIf .Item("payDtl_formula").ToString.IndexOf("-") > -1 Then
                                .Item("payDtl_subtotal") = Format(.Item("payDtl_amt") - .Item("payDtl_val"), sCostDoubleFormat)
                            End If
                        End With
                    End If
                Next

                pdvPaymentDtl.RowFilter = "payDtl_type = '附加藥費'"
                For i As Integer = 0 To pdvPaymentDtl.Count - 1
                    iGrpID = CInt(pdvPaymentDtl(i)("payGrp_id"))
                    pdvPayment.RowFilter = "payGrp_id = '" & pdvPaymentDtl(i)("payGrp_id") & "' and payItem_id = '" & pdvPaymentDtl(i)("payItem_id") & "' " _
                        & "and payItem_type_en <> 'Package' "
                    Dim iHerbCostItem As Integer = 0
                    ' The view's RowFilter text is reused as a Select expression on the whole
                    ' table, with a type condition added, so the lookup matches the filter just
                    ' set. Every '附加藥費' detail row needs a payment row of type '附加藥費' with the
                    ' same group and item. Without one, indexing (0) throws and the Catch skips
                    ' the rest, including the '名貴藥材' pass.
                    If dtHerbCostItem.Select("herbCostItem_name_tc = '" & pdvPayment.Table.Select(pdvPayment.RowFilter & " and payItem_type_tc = '附加藥費'")(0)("payItem_herb_cost_setting_tc") & "'").Length > 0 Then
                        iHerbCostItem = dtHerbCostItem.Select("herbCostItem_name_tc = '" & pdvPayment.Table.Select(pdvPayment.RowFilter & " and payItem_type_tc = '附加藥費'")(0)("payItem_herb_cost_setting_tc") & "'")(0)("herbCostItem_id")
                    End If

                    With pdvPaymentDtl(i)
                        ' Only the settings '味數' and '用量' change the amount. Any other setting
                        ' leaves the amount untouched; the subtotal follows the amount either way.
                        Select Case pdvPayment.Table.Select(pdvPayment.RowFilter & " and payItem_type_tc = '附加藥費'")(0)("payItem_herb_cost_setting_tc")
                            Case "味數"
                                .Item("payDtl_prepaid_amt") = 0
                                .Item("payDtl_amt") = GetAdditionalItemPresCost(iGrpID, iHerbCostItem, pdvPresList.Table, pdvPresDetail.Table, dtPresPay)
                            Case "用量"
                                .Item("payDtl_prepaid_amt") = 0
                                .Item("payDtl_amt") = GetAdditionalQtyPresCost(iGrpID, iHerbCostItem, pdvPresList.Table, pdvPresDetail.Table, dtPresPay, pdvItemList)
                        End Select

                        If .Item("payDtl_formula").ToString.IndexOf("*") > -1 Then
                            .Item("payDtl_subtotal") = Format(.Item("payDtl_amt").ToString * .Item("payDtl_val"), sCostDoubleFormat)
                        ElseIf .Item("payDtl_formula").ToString.IndexOf("-") > -1 Then
                            .Item("payDtl_subtotal") = Format(.Item("payDtl_amt") - .Item("payDtl_val"), sCostDoubleFormat)
                        End If
                    End With
                Next

                ' In this pass payDtl_prepaid_amt is never reset, unlike in the other three.
                pdvPaymentDtl.RowFilter = "payDtl_type = '名貴藥材'"
                For i As Integer = 0 To pdvPaymentDtl.Count - 1
                    pdvPayment.RowFilter = "payGrp_id = '" & pdvPaymentDtl(i)("payGrp_id") & "' and payItem_id = '" & pdvPaymentDtl(i)("payItem_id") & "' " _
                        & "and payItem_type_en <> 'Package' "
                    With pdvPaymentDtl(i)
                        If pdvPayment.Count > 0 Then
                            ' GetExpHerb works on fresh default views over copies of the
                            ' prescription tables, so filters or edits it applies do not reach the
                            ' caller's views. piAddonMethod and the literal "1" are passed through
                            ' as given.
                            .Item("payDtl_amt") = GetExpHerb(pdvPresList.Table.Copy.DefaultView, pdvPresDetail.Table.Copy.DefaultView, pdvItemList, piAddonMethod, "1")
                        End If
                        ' The subtotal is recomputed even when no payment row matched and the
                        ' amount was left as it was.
                        If .Item("payDtl_formula").ToString.IndexOf("*") > -1 Then
                            .Item("payDtl_subtotal") = Format(.Item("payDtl_amt").ToString * .Item("payDtl_val"), sCostDoubleFormat)
                        ElseIf .Item("payDtl_formula").ToString.IndexOf("-") > -1 Then
                            .Item("payDtl_subtotal") = Format(.Item("payDtl_amt") - .Item("payDtl_val"), sCostDoubleFormat)
                        End If
                    End With
                Next
            End If



        Catch ex As Exception
            ' Errors are only logged; the caller gets no signal that some detail rows were not
            ' recalculated.
            ErrorLog.errLog(ex, "")

        End Try


    End Sub

#End Region
#Region "Return Payment data"
    ''' <summary>
    ''' Loads the statement built for sSavePayNo into the class-level db through setClsDB and
    ''' returns that same instance, so the caller and later uses of db share one object.
    ''' </summary>
    Public Function GetPaymentCU(ByVal sSavePayNo As String) As Database
        db.setClsDB(clsSQL.GetPaymentCU(sSavePayNo), db.Connection, True)
        Return db
    End Function
#End Region
#Region "Delete Payment Data"
    ''' <summary>
    ''' Detail rows are deleted before the list row, and AndAlso skips the list delete when the
    ''' detail delete fails. The result is False in that case or on any exception, which is logged.
    ''' </summary>
    Public Function DeletePrePayment(ByVal sPayNo As String, ByVal dbSave As Database) As Boolean
        Try
            If dbSave.bExNonQuery(clsSQL.DeletePayDetail(sPayNo), True, "", "tcma") AndAlso dbSave.bExNonQuery(clsSQL.DeletePayList(sPayNo), True, "", "tcma") Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a single voucher delete by pay number; returns False on a failed statement or a logged
    ''' exception.
    ''' </summary>
    Public Function DeleteVoucher(ByVal sPayNo As String, ByVal dbSave As Database) As Boolean
        Try
            If dbSave.bExNonQuery(clsSQL.DeleteVoucher(sPayNo), True, "", "tcma") Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try
    End Function
#End Region

#Region "Save Payment data"
    Public Function SavePayment(ByVal psSavePayNo As String, ByVal psPatNo As String, ByVal psRegNo As String, _
                                ByVal psStaffNo As String, ByVal psStaffName As String, ByVal psCMPCode As String, _
                                ByVal pdvPaymentList As DataView, ByVal psCreateBy As String, _
                                ByVal pdtCreateDt As DateTime, ByRef dbSave As Database, ByVal sPayGrpName As String, _
                                Optional ByVal iPaystatus As Integer = 0, _
                                Optional ByVal dTotAmt As Double = 0, _
                                Optional ByVal dProcAmt As Double = 0) As Boolean

        Try
            ' Clearing RowFilter makes every current row of pdvPaymentList be inserted, whatever
            ' filter the caller had applied. Rows are sent one statement each by index, with the
            ' same iPaystatus, dTotAmt and dProcAmt for every row. The first failure returns
            ' False.
            pdvPaymentList.RowFilter = ""
            For li_Temp As Integer = 0 To pdvPaymentList.Count - 1
                If Not dbSave.bExNonQuery(clsSQL.InsertPaymentList(psSavePayNo, psPatNo, psRegNo, psStaffNo, psStaffName, psCMPCode, pdvPaymentList, _
                                                   psCreateBy, pdtCreateDt, li_Temp, sPayGrpName, iPaystatus, dTotAmt, dProcAmt), True, "", "tcma") Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes list, detail and discount rows in that order and stops with False at the first failed
    ''' statement. Unlike SavePaymentDtl, it does not clear the filters on pdvPaymentDtl and
    ''' pdvDisctDtl, so only rows visible under the caller's filters are saved. pbPrePaymentMode is
    ''' passed to every detail and discount insert.
    ''' </summary>
    Public Function Full_SavePayment(ByVal psSavePayNo As String, ByVal psPatNo As String, ByVal psRegNo As String, _
                                ByVal psStaffNo As String, ByVal psStaffName_tc As String, ByVal psStaffName_sc As String, ByVal psStaffName_en As String, ByVal psCMPCode As String, _
                                ByVal pdvPaymentList As DataView, ByVal pdvPaymentDtl As DataView, _
                                ByVal pdvDisctDtl As DataView, ByVal psCreateBy As String, _
                                ByVal pdtCreateDt As DateTime, ByRef dbSave As Database, ByVal sPayGrpName_tc As String, ByVal sPayGrpName_sc As String, ByVal sPayGrpName_en As String, ByVal pbPrePaymentMode As Boolean, _
                                ByVal iPayFull As Boolean, _
                                Optional ByVal iPaystatus As Integer = 0, _
                                Optional ByVal dTotAmt As Double = 0, _
                                Optional ByVal dDictAmt As Double = 0, _
                                Optional ByVal dProcAmt As Double = 0, _
                                Optional ByVal dRefund As Double = 0, _
                                Optional ByVal dExcludedTax As Double = 0, _
                                Optional ByVal pbCleanPayment As Boolean = False, _
                                Optional ByVal pdrPaymentMethod As DataRow = Nothing, _
                                Optional ByVal pSaveinPayment As Boolean = False) As Boolean

        Dim iCounter As Integer
        Try
            ' The loop bound comes from a fresh default view over a copy of the table. That view
            ' has no RowFilter, so it counts every current row of the table regardless of
            ' pdvPaymentList's own filter.
            iCounter = pdvPaymentList.Table.Copy.DefaultView.Count - 1
            For LiTemp As Integer = 0 To iCounter
                If Not dbSave.bExNonQuery(clsSQL.InsertPaymentList_Full(psSavePayNo, psPatNo, psRegNo, psStaffNo, psStaffName_tc, psStaffName_sc, psStaffName_en, psCMPCode, pdvPaymentList, _
                                                   psCreateBy, pdtCreateDt, LiTemp, sPayGrpName_tc, sPayGrpName_sc, sPayGrpName_en, iPayFull, iPaystatus, dTotAmt, dDictAmt, dProcAmt, dRefund, dExcludedTax, pbCleanPayment, pdrPaymentMethod, pSaveinPayment), True, "", "tcma") Then
                    Return False
                End If
            Next

            For i As Integer = 0 To pdvPaymentDtl.Count - 1
                ' A patpack_id with several ';'-separated parts whose first part is empty gets the
                ' pay number prefixed, and the caller's row itself changes. For example, ';12;15'
                ' with pay number 'P001' becomes 'P001;12;15'. A value without ';', or with a
                ' non-empty first part, is saved as it is.
                Dim arrPatPackId As String() = pdvPaymentDtl(i)("patpack_id").ToString.Split(";"c)
                If arrPatPackId.Length > 1 Then
                    If arrPatPackId(0).Length = 0 Then
                        pdvPaymentDtl(i)("patpack_id") = psSavePayNo & pdvPaymentDtl(i)("patpack_id").ToString
                    End If
                End If
                If Not dbSave.bExNonQuery(clsSQL.InsertPaymentDtl(psSavePayNo, psPatNo, psRegNo, psStaffName_tc, psCMPCode, pdvPaymentDtl, _
                                                     psCreateBy, pdtCreateDt, i, pbPrePaymentMode), True, "", "tcma") Then
                    Return False
                End If
            Next

            ' Discount rows go through the same InsertPaymentDtl statement as the detail rows.
            For i As Integer = 0 To pdvDisctDtl.Count - 1
                If Not dbSave.bExNonQuery(clsSQL.InsertPaymentDtl(psSavePayNo, psPatNo, psRegNo, psStaffName_tc, psCMPCode, pdvDisctDtl, _
                                                     psCreateBy, pdtCreateDt, i, pbPrePaymentMode), True, "", "tcma") Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' psPayNo, colName and piPayStatus are handed straight to UpdatePaymentColValue. Exceptions
    ''' return False without being logged, unlike the other methods here.
    ''' </summary>
    Public Function UpdatePaymentColumnByPayId(ByRef dbSave As Database, ByVal psPayNo As String, ByVal colName As String, ByVal piPayStatus As String) As Boolean
        Try

            If Not dbSave.bExNonQuery(clsSQL.UpdatePaymentColValue(psPayNo, colName, piPayStatus), True, "", "tcma") Then Return False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Performs the same list insert as the first loop of Full_SavePayment, but the filter is
    ''' cleared first and False is passed as the last argument. No detail or discount rows are
    ''' written.
    ''' </summary>
    Public Function SavePayment_Full(ByVal psSavePayNo As String, ByVal psPatNo As String, ByVal psRegNo As String, _
                                ByVal psStaffNo As String, ByVal psStaffName_tc As String, ByVal psStaffName_sc As String, ByVal psStaffName_en As String, ByVal psCMPCode As String, _
                                ByVal pdvPaymentList As DataView, ByVal psCreateBy As String, _
                                ByVal pdtCreateDt As Date, ByRef dbSave As Database, ByVal sPayGrpName_tc As String, ByVal sPayGrpName_sc As String, ByVal sPayGrpName_en As String, _
                                ByVal iPayFull As Boolean, _
                                Optional ByVal iPaystatus As Integer = 0, _
                                Optional ByVal dTotAmt As Double = 0, _
                                Optional ByVal dDictAmt As Double = 0, _
                                Optional ByVal dProcAmt As Double = 0, _
                                Optional ByVal dRefund As Double = 0, _
                                Optional ByVal dExcludedTax As Double = 0, _
                                Optional ByVal pbCleanPayment As Boolean = False, _
                                Optional ByVal pdrPaymentMethod As DataRow = Nothing) As Boolean

        Try
            pdvPaymentList.RowFilter = ""
            For li_Temp As Integer = 0 To pdvPaymentList.Count - 1
                If Not dbSave.bExNonQuery(clsSQL.InsertPaymentList_Full(psSavePayNo, psPatNo, psRegNo, psStaffNo, psStaffName_tc, psStaffName_sc, psStaffName_en, psCMPCode, pdvPaymentList, _
                                                   psCreateBy, pdtCreateDt, li_Temp, sPayGrpName_tc, sPayGrpName_sc, sPayGrpName_en, iPayFull, iPaystatus, dTotAmt, dDictAmt, dProcAmt, dRefund, dExcludedTax, pbCleanPayment, pdrPaymentMethod, False), True, "", "tcma") Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' When pbCleanPayment is True nothing is written and True is returned. Otherwise both views
    ''' lose their RowFilter so all current rows are inserted, detail rows first and discount rows
    ''' after, with the prepayment flag passed as False.
    ''' </summary>
    Public Function SavePaymentDtl(ByVal psSavePayNo As String, ByVal psPatNo As String, ByVal psRegNo As String, _
                                   ByVal psStaffName As String, ByVal psCMPCode As String, _
                                   ByVal pdvPaymentDtl As DataView, ByVal pdvDisctDtl As DataView, ByVal psCreateBy As String, _
                                   ByVal pdtCreateDt As DateTime, ByRef dbSave As Database, Optional ByVal pbCleanPayment As Boolean = False) As Boolean
        Try
            If pbCleanPayment = False Then
                pdvPaymentDtl.RowFilter = ""
                For i As Integer = 0 To pdvPaymentDtl.Count - 1
                    If Not dbSave.bExNonQuery(clsSQL.InsertPaymentDtl(psSavePayNo, psPatNo, psRegNo, psStaffName, psCMPCode, pdvPaymentDtl, _
                                                         psCreateBy, pdtCreateDt, i, False), True, "", "tcma") Then
                        Return False
                    End If
                Next

                pdvDisctDtl.RowFilter = ""
                For i As Integer = 0 To pdvDisctDtl.Count - 1
                    If Not dbSave.bExNonQuery(clsSQL.InsertPaymentDtl(psSavePayNo, psPatNo, psRegNo, psStaffName, psCMPCode, pdvDisctDtl, _
                                                         psCreateBy, pdtCreateDt, i, False), True, "", "tcma") Then
                        Return False
                    End If
                Next

            End If

            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try
    End Function
    Public Function InsertPatPackage(ByVal psSavePayNo As String, ByVal psPatNo As String, ByVal psRegNo As String, _
                                     ByVal psStaffName As String, ByVal psCMPCode As String, _
                                     ByVal pdvPatientPack As DataView, ByVal psCreateBy As String, _
                                     ByVal pdtCreateDt As DateTime, ByRef dbSave As Database) As Boolean
        Try
            ' The filter is cleared so every current package row is inserted by index; the first
            ' failed insert returns False.
            pdvPatientPack.RowFilter = ""
            For i As Integer = 0 To pdvPatientPack.Count - 1
                With pdvPatientPack(i)
                    If Not dbSave.bExNonQuery(clsSQL.InsertPatientPack(psSavePayNo, psPatNo, psRegNo, psStaffName, psCMPCode, _
                                                       pdvPatientPack, psCreateBy, pdtCreateDt, i), True, "", "tcma") Then
                        Return False
                    End If
                End With
            Next
            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try
    End Function

    Public Function UpdatePatPackage(ByVal psSavePayNo As String, ByVal psPatNo As String, ByVal psRegNo As String, _
                                     ByVal psStaffName As String, ByVal psCMPCode As String, _
                                     ByVal pdtPatientPack As DataTable, ByVal psCreateBy As String, _
                                     ByVal pdtCreateDt As DateTime, ByRef dbSave As Database) As Boolean
        Try
            ' Only Added, Modified and Deleted rows produce a statement; Unchanged rows are
            ' skipped. Deleted rows are still reached because the Rows collection keeps them until
            ' changes are accepted. This method never calls AcceptChanges, so calling it again
            ' resends the same statements.
            For Each dr As DataRow In pdtPatientPack.Rows
                Select Case dr.RowState
                    Case DataRowState.Added
                        If Not dbSave.bExNonQuery(clsSQL.InsertPatientPack(psSavePayNo, psPatNo, psRegNo, psStaffName, psCMPCode, _
                                                           dr, psCreateBy, pdtCreateDt), True, "", "tcma") Then
                            Return False
                        End If
                    Case DataRowState.Modified
                        If Not dbSave.bExNonQuery(clsSQL.UpdatePatientPack(psSavePayNo, psPatNo, psRegNo, psStaffName, psCMPCode, _
                                                           dr, psCreateBy, pdtCreateDt), True, "", "tcma") Then
                            Return False
                        End If
                    Case DataRowState.Deleted
                        If Not dbSave.bExNonQuery(clsSQL.DeletePatientPack(psSavePayNo, psPatNo, psRegNo, psStaffName, psCMPCode, _
                                                           dr, psCreateBy, pdtCreateDt), True, "", "tcma") Then
                            Return False
                        End If
                End Select
            Next
            Return True
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The payment is marked void first. Package-item counts are then sent and deletePatPack is run
    ''' for the '套票' rows. Any failed statement returns False at once without undoing earlier ones.
    ''' Exceptions are shown in a message box rather than logged, and pdvPayDtl keeps the '套票'
    ''' filter afterwards.
    ''' </summary>
    Public Function voidPayment(ByVal pdb As Database, ByVal psRegID As String, ByVal psPayID As String, ByVal psStaff_tc As String, ByVal psStaff_sc As String, ByVal psStaff_en As String, ByVal psReason As String, ByVal psPatID As String, ByVal pdvPayDtl As DataView, ByVal piPackUsed As Integer) As Boolean

        Try

            If Not pdb.bExNonQuery(clsSQL.voidPayment(psPayID, psStaff_tc, psStaff_sc, psStaff_en, psReason), True, "", "tcma") Then Return False

            ' Package-item counts are sent only when piPackUsed is 0; the '套票' deletions below run
            ' either way.
            If piPackUsed = 0 Then
                pdvPayDtl.RowFilter = "payDtl_type = '套票項目'"
                If pdvPayDtl.Count > 0 Then
                    ' Distinct payGrp_id values are taken so each group is updated once with its
                    ' row count. For example, two '套票項目' rows in group 4 and one in group 9 give
                    ' updatePatpack calls with counts 2 and 1.
                    Dim dt As DataTable = pdvPayDtl.ToTable(True, "payGrp_id")
                    For i As Integer = 0 To dt.Rows.Count - 1
                        ' payGrp_id is compared unquoted here, unlike the quoted comparisons in
                        ' UpdateHerbAmt.
                        pdvPayDtl.RowFilter = "payDtl_type = '套票項目' and payGrp_id = " & dt.Rows(i)("payGrp_id")
                        If Not pdb.bExNonQuery(clsSQL.updatePatpack(psPatID, dt.Rows(i)("payGrp_id"), psStaff_tc, pdvPayDtl.Count), True, "", "tcma") Then Return False
                    Next
                End If
            End If

            pdvPayDtl.RowFilter = "payDtl_type = '套票'"

            If pdvPayDtl.Count > 0 Then
                For i As Integer = 0 To pdvPayDtl.Count - 1
                    ' Makes one deletePatPack call per '套票' row, keyed by patient and payGrp_id,
                    ' so two rows in the same group produce two calls.
                    If Not pdb.bExNonQuery(clsSQL.deletePatPack(psPatID, pdvPayDtl(i)("payGrp_id")), True, "", "tcma") Then Return False
                Next
            End If

            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

#End Region


End Class
