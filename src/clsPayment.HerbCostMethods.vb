' Works out herbal-prescription charges for the payment class: a tier table built from pay
' settings, a per-day fee for combination items, a per-day fee chosen by herb type, weight-based
' dispensing cost, the cost of tax-excluded herbs, and extra cost for doses above a limit. Each
' public method walks the prescription list and matches detail rows to it by pres_id, either
' through DataTable.Select or by setting RowFilter on the detail view once per prescription.
' GetdtRange feeds GetPresComboQtyCost, which looks up the tier holding each prescription's
' combination count. The view-based methods log any exception through ErrorLog and return 0
' instead of a partial total.
Imports System.Data.SqlClient
Imports DLL_Payment.DLL_Error_Log
Imports DLL_Payment.DLL_DB_Bill

Partial Public Class clsPayment

#Region "Select Method Cost 2.0 2014.10.28"
    ''' <summary>
    ''' Builds a tier table for one setting group; each row has an id, an active flag, an inclusive
    ''' min–max range and an amount. Values are read through getPresPayVal using keys formed as
    ''' piMethodName plus "_a_max", "_b_min" and so on.
    ''' </summary>
    Private Function GetdtRange(ByVal pdtPresPay As DataTable, ByVal piPayGrpID As Integer, _
                                ByVal piMethodID As Integer, ByVal piType As Integer, ByVal piMethodName As String) As DataTable
        'piMethodType = 1 煎藥
        'piMethodType = 2 每日(診療)
        'piMethodType = 3 每日(住院)
        'piMethodType = 4 每日(居家)
        Dim dtTemp As New DataTable
        ' Column names carry the piMethodName prefix, so callers must filter on the same prefix;
        ' with "combo_qty" the columns become combo_qty_min, combo_qty_max and combo_qty_amt.
        dtTemp.Columns.Add(piMethodName & "_id")
        dtTemp.Columns.Add(piMethodName & "_active", Type.GetType("System.Int32"))
        dtTemp.Columns.Add(piMethodName & "_min", Type.GetType("System.Double"))
        dtTemp.Columns.Add(piMethodName & "_max", Type.GetType("System.Double"))
        dtTemp.Columns.Add(piMethodName & "_amt", Type.GetType("System.Double"))

        Dim dr As DataRow = Nothing
        'piPayGrpID = 1 中藥飲片(客戶自煎
        'piPayGrpID = 2 中藥飲片(協助煎藥)
        'piPayGrpID = 3 小包裝中藥飲片
        dr = dtTemp.NewRow()
        ' The id is taken from Rows.Count before Add, so ids run 1, 2, 3… in the order rows are
        ' added, with no gaps even when middle tiers are left out.
        dr(piMethodName & "_id") = dtTemp.Rows.Count + 1
        dr(piMethodName & "_active") = 1
        ' The first tier always exists, is always active and always starts at 0; only its upper
        ' bound and amount come from the settings.
        dr(piMethodName & "_min") = 0.0
        dr(piMethodName & "_max") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_a_max")
        dr(piMethodName & "_amt") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_a_amt")
        dtTemp.Rows.Add(dr)

        ' Tiers b to e are added only when their _active value converts to 1. An inactive tier is
        ' left out rather than stored with active 0, so every row in the result has active 1.
        If CDbl(getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_b_active")) = 1 Then
            dr = dtTemp.NewRow()
            dr(piMethodName & "_id") = dtTemp.Rows.Count + 1
            dr(piMethodName & "_active") = CInt(getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_b_active"))
            dr(piMethodName & "_min") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_b_min")
            dr(piMethodName & "_max") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_b_max")
            dr(piMethodName & "_amt") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_b_amt")
            dtTemp.Rows.Add(dr)
        End If
        If CDbl(getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_c_active")) = 1 Then
            dr = dtTemp.NewRow()
            dr(piMethodName & "_id") = dtTemp.Rows.Count + 1
            dr(piMethodName & "_active") = CInt(getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_c_active"))
            dr(piMethodName & "_min") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_c_min")
            dr(piMethodName & "_max") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_c_max")
            dr(piMethodName & "_amt") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_c_amt")
            dtTemp.Rows.Add(dr)
        End If

        If CDbl(getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_d_active")) = 1 Then
            dr = dtTemp.NewRow()
            dr(piMethodName & "_id") = dtTemp.Rows.Count + 1
            dr(piMethodName & "_active") = CInt(getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_d_active"))
            dr(piMethodName & "_min") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_d_min")
            dr(piMethodName & "_max") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_d_max")
            dr(piMethodName & "_amt") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_d_amt")
            dtTemp.Rows.Add(dr)
        End If
        If CDbl(getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_e_active")) = 1 Then
            dr = dtTemp.NewRow()
            dr(piMethodName & "_id") = dtTemp.Rows.Count + 1
            dr(piMethodName & "_active") = CInt(getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_e_active"))
            dr(piMethodName & "_min") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_e_min")
            dr(piMethodName & "_max") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_e_max")
            dr(piMethodName & "_amt") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_e_amt")
            dtTemp.Rows.Add(dr)
        End If

        ' The last tier is open-ended: its lower bound is the "_f_max" setting and its upper bound
        ' is fixed at 99999999, so any count above the configured tiers still finds a row.
        dr = dtTemp.NewRow()
        dr(piMethodName & "_id") = dtTemp.Rows.Count + 1
        dr(piMethodName & "_active") = 1
        dr(piMethodName & "_min") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_f_max")
        dr(piMethodName & "_max") = 99999999
        dr(piMethodName & "_amt") = getPresPayVal(pdtPresPay, piPayGrpID, piMethodID, piType, piMethodName & "_f_amt")
        dtTemp.Rows.Add(dr)

        Return dtTemp
    End Function

    'Select Method Cost 2.0 2014.10.28
    Public Function GetInRangeAmt(ByVal pdVal As Double, _
                                  ByVal pdMin As Double, ByVal pdMax As Double, _
                                  ByVal pbActive As Boolean, ByVal pdAmt As Double) As Double
        ' Both bounds are inclusive and the flag must be set. For example, pdVal 5 with range
        ' 3–10, active True and amount 20 returns 20; pdVal 11, or active False, returns 0.
        If pdVal >= pdMin AndAlso pdVal <= pdMax AndAlso pbActive Then
            Return pdAmt
        End If
        Return 0
    End Function

    'Select Method Cost 2.0 2014.10.28
    Public Function GetPresComboQtyCost(ByVal piPayGrpID As Integer, ByVal piMethodID As Integer, ByVal pdtPresList As DataTable, ByVal pdtPresDetail As DataTable, _
                                        ByVal pdtPresPay As DataTable, ByVal pdtItemList As DataTable) As Double
        ' Adds pres_day times the tier amount for each prescription, with the tier chosen by how
        ' many of its detail rows are marked as combination items.
        Dim dSum As Double = 0
        Dim comboQty As Double
        ' Type 1 and the "combo_qty" prefix give the columns that the filters below refer to.
        Dim dtTemp As DataTable = GetdtRange(pdtPresPay, piPayGrpID, piMethodID, 1, "combo_qty")

        For Each r As DataRow In pdtPresList.Rows
            ' Deleted prescriptions and those with no detail rows are skipped, as in
            ' GetPresDailyCost.
            If r.RowState = DataRowState.Deleted OrElse pdtPresDetail.Select("pres_id = '" & r("pres_id") & "'").Length = 0 Then
                Continue For
            End If

            ' Counts only the detail rows whose presDtl_combo is '複'; a prescription with none
            ' adds nothing.
            comboQty = pdtPresDetail.Select("pres_id = '" & r("pres_id") & "' AND presDtl_combo = '複'").Length
            If comboQty > 0 Then
                ' Because tier bounds are inclusive, a count that sits exactly on a shared
                ' boundary matches two tiers, and the amount comes from the first row Select
                ' returns. For example, with pres_day 7, a count of 2 and a matching amount of 10,
                ' the prescription adds 70.
                If dtTemp.Select("combo_qty_min <=" & comboQty & " AND combo_qty_max >=" & comboQty).Length > 0 Then
                    dSum += r("pres_day") * dtTemp.Select("combo_qty_min <=" & comboQty & " AND combo_qty_max >=" & comboQty)(0).Item("combo_qty_amt")
                End If
            End If
        Next

        Return dSum
    End Function
    'Select Method Cost 2.0 2014.10.28
    Public Function GetPresDailyCost(ByVal piPayGrpID As Integer, ByVal piMethodID As Integer, _
                                     ByVal pdtPresList As DataTable, ByVal pdtPresDetail As DataTable, _
                                     ByVal pdtPresPay As DataTable, Optional ByVal pdtItemList As DataTable = Nothing, Optional ByVal pdMinusDay As Double = 0) As Double
        ' Adds a per-day fee for each prescription, with the fee row chosen by pay group, cost
        ' item and herb type.
        Dim dSum As Double = 0
        Dim dSumTcm As Double = 0
        Dim sherb_id As String = ""
        'piMethodType = 1 煎藥
        'piMethodType = 2 每日(診療)
        'piMethodType = 3 每日(住院)
        'piMethodType = 4 每日(居家)

        If pdtPresList.Rows.Count = 0 Then
            Return 0
        End If

        For Each r As DataRow In pdtPresList.Rows
            If r.RowState = DataRowState.Deleted Then
                Continue For
            End If
            If pdtPresDetail.Select("pres_id = '" & r("pres_id") & "'").Length = 0 Then
                Continue For
            End If
            ' Only the first detail row is read; its herb_id is the key for the item-list lookup
            ' below.
            sherb_id = (pdtPresDetail.Select("pres_id = '" & r("pres_id") & "'"))(0).Item("herb_id")
            ' The herb type comes from the first detail row only, and it chooses the rate for the
            ' whole prescription: type 1 uses herbCostSet_type 1, anything else uses type 0.
            ' Without an item list, or with the herb missing from it, the row's dispense flag
            ' (1 granule, 0 raw) gives the type.
            Dim iHerbType As Integer
            If Not pdtItemList Is Nothing AndAlso pdtItemList.Select("herb_id = '" & sherb_id & "'").Length > 0 Then
                iHerbType = pdtItemList.Select("herb_id = '" & sherb_id & "'")(0).Item("herb_type")
            Else
                iHerbType = pdtPresDetail.Select("pres_id = '" & r("pres_id") & "'")(0).Item("presDtl_dispense")
            End If
            If iHerbType = 1 Then
                ' Only the first settings row matching group, item and type 1 is used; if there is
                ' none, the prescription adds nothing. For example, a value of 15, GetPresDay
                ' giving 7 and GetDispAtSite giving 1 add 105.
                If pdtPresPay.Select("payGrp_id = '" & piPayGrpID & "' AND herbCostItem_id = '" & piMethodID & "'AND herbCostSet_type = '1'").Length > 0 Then
                    dSum += pdtPresPay.Select("payGrp_id = '" & piPayGrpID & "' AND herbCostItem_id = '" & piMethodID & "'AND herbCostSet_type = '1'")(0).Item("herbCostSet_val") * GetPresDay(pdtPresList, r("pres_id")) * GetDispAtSite(pdtPresList, r("pres_id").ToString)
                End If
            Else
                ' Same lookup with herbCostSet_type 0 for every herb type other than 1; these
                ' amounts build up in a separate total.
                If pdtPresPay.Select("payGrp_id = '" & piPayGrpID & "' AND herbCostItem_id = '" & piMethodID & "'AND herbCostSet_type = '0'").Length > 0 Then
                    dSumTcm += pdtPresPay.Select("payGrp_id = '" & piPayGrpID & "' AND herbCostItem_id = '" & piMethodID & "'AND herbCostSet_type = '0'")(0).Item("herbCostSet_val") * GetPresDay(pdtPresList, r("pres_id")) * GetDispAtSite(pdtPresList, r("pres_id").ToString)
                End If
            End If

        Next

        ' The type 1 and type 0 totals are returned as one sum.
        Return dSum + dSumTcm

    End Function
    'Select Method Cost 2.0 2014.10.28
    Public Function GetPresWeightCost(ByVal pdtPresList As DataTable, ByVal pdtPresDetail As DataTable, Optional ByVal pdtItemList As DataTable = Nothing, Optional ByVal pdMinusDay As Double = 0) As Double
        ' Sums unit cost (cost ÷ weight) × quantity × (days − pdMinusDay) over every detail row.
        ' Rows whose herb is found in the item list are priced from the item list and then
        ' overwritten with its values.
        Dim dr() As DataRow = Nothing
        Dim vLpList As DataView, vLpDtl As DataView

        ' Default views are used, so the list is walked in whatever order and filter its default
        ' view currently has.
        vLpList = pdtPresList.DefaultView
        vLpDtl = pdtPresDetail.DefaultView
        Dim newUnitTc As Double = 0
        Try
            Dim dTotalWeightCost As Double = 0
            For Lp1 As Integer = 0 To vLpList.Count - 1
                ' The filter stays on pdtPresDetail.DefaultView after return, so anything that
                ' later reads that view sees only the last prescription's rows until the filter is
                ' reset.
                vLpDtl.RowFilter = " pres_id = '" & vLpList.Item(Lp1).Item("pres_id") & "'"
                For Lp2 As Integer = 0 To vLpDtl.Count - 1
                    If pdtItemList Is Nothing Then
                        ' With no item list, the row's own values are used. For example, disp cost
                        ' 100, weight 50, quantity 3, 7 days and pdMinusDay 0 give 2 × 3 × 7 = 42.
                        dTotalWeightCost += (vLpDtl.Item(Lp2).Item("presDtl_disp_cost") / vLpDtl.Item(Lp2).Item("presDtl_weight")) * vLpDtl.Item(Lp2).Item("presDtl_qty") * (vLpList.Item(Lp1).Item("pres_day") - pdMinusDay)
                    Else
                        ' herb_id is trimmed before lookup; a herb missing from the list falls
                        ' back to the row's own values, as in the no-list case.
                        dr = pdtItemList.Select("herb_id = '" & vLpDtl.Item(Lp2).Item("herb_id").ToString.Trim & "'")
                        If dr.Length = 0 Then
                            dTotalWeightCost += (vLpDtl.Item(Lp2).Item("presDtl_disp_cost") / vLpDtl.Item(Lp2).Item("presDtl_weight")) * vLpDtl.Item(Lp2).Item("presDtl_qty") * (vLpList.Item(Lp1).Item("pres_day") - pdMinusDay)
                        Else
                            ' The quantity is converted from the row's prescribing unit to the
                            ' herb's unit using herb_ratio, so it matches the item list's
                            ' cost-per-weight basis.
                            newUnitTc = UnitConversion(vLpDtl.Item(Lp2).Item("presDtl_qty"), dr(0).Item("herb_ratio"), vLpDtl.Item(Lp2).Item("presDtl_unit_tc"), dr(0).Item("herb_pres_unit_tc"))
                            dTotalWeightCost += ((dr(0).Item("herb_disp_cost") / dr(0).Item("herb_weight")) * newUnitTc) * (vLpList.Item(Lp1).Item("pres_day") - pdMinusDay)

                            ' Only cost and weight are written back, not pres_id, so the row stays
                            ' in the filtered view while the loop goes on. After this call the
                            ' detail rows hold the item list's cost and weight.
                            vLpDtl.Item(Lp2).BeginEdit()
                            vLpDtl.Item(Lp2).Item("presDtl_disp_cost") = dr(0).Item("herb_disp_cost")
                            vLpDtl.Item(Lp2).Item("presDtl_weight") = dr(0).Item("herb_weight")
                            vLpDtl.Item(Lp2).EndEdit()
                        End If
                    End If
                Next
            Next
            Return dTotalWeightCost
        Catch ex As Exception
            ' Any failure, such as a DBNull in the arithmetic, is logged and the whole result
            ' becomes 0. Rows already written back keep their new values.
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function
    'Select Method Cost 2.0 2014.10.28
    Public Function CalExcludedAmt(ByVal pdtPresList As DataTable, ByVal pdtPresDetail As DataTable, ByVal pdtItemList As DataTable) As Double
        ' Same loop as GetPresWeightCost, but it counts only herbs flagged as tax-excluded in the
        ' item list and changes no rows.
        Dim dr() As DataRow = Nothing
        Dim vLpList As DataView, vLpDtl As DataView

        vLpList = pdtPresList.DefaultView
        vLpDtl = pdtPresDetail.DefaultView
        Try
            Dim dTotalWeightCost As Double = 0
            For Lp1 As Integer = 0 To vLpList.Count - 1
                vLpDtl.RowFilter = " pres_id = '" & vLpList.Item(Lp1).Item("pres_id") & "'"
                For Lp2 As Integer = 0 To vLpDtl.Count - 1
                    ' pdtItemList is required here; if it is Nothing, the first detail row raises
                    ' an exception, which is logged, and 0 is returned.
                    dr = pdtItemList.Select("herb_id = '" & vLpDtl.Item(Lp2).Item("herb_id").ToString.Trim & "' AND herb_tax_excluded = 1")
                    If dr.Length > 0 Then
                        ' Uses full pres_day, with no day reduction and no unit conversion. For
                        ' example, cost 60, weight 30, quantity 4 and 5 days give 40.
                        dTotalWeightCost += dr(0).Item("herb_disp_cost") / dr(0).Item("herb_weight") * vLpDtl.Item(Lp2).Item("presDtl_qty") * vLpList.Item(Lp1).Item("pres_day")
                    End If
                Next
            Next
            Return dTotalWeightCost
        Catch ex As Exception
            ErrorLog.errLog(ex, "")
            Return 0
        End Try
    End Function
    'Select Method Cost 2.0 2014.10.24
    Public Function GetExpHerb(ByVal pdvPresList As DataView, ByVal pdvPresDetail As DataView, ByVal pdtItemList As DataTable, ByVal piAddonMethod As Integer, Optional ByVal pdbtype As String = "0") As Double
        'pdbtype  0(byDay)  1(byUnit)
        If pdbtype = 0 Then
            ' Handles pdbtype "0", by day: each detail row with a positive presDtl_exp_day_cost
            ' adds that cost times pres_day. The result is not rounded.
            Try
                Dim dTotalHerbCost As Double = 0
                For Lp1 As Integer = 0 To pdvPresList.Count - 1
                    ' This sets RowFilter on the caller's view, which stays filtered to the last
                    ' prescription afterwards.
                    pdvPresDetail.RowFilter = " pres_id = '" & pdvPresList.Item(Lp1).Item("pres_id") & "'"
                    For Lp2 As Integer = 0 To pdvPresDetail.Count - 1
                        If pdvPresDetail.Item(Lp2).Item("presDtl_exp_day_cost") > 0 Then
                            dTotalHerbCost += pdvPresDetail.Item(Lp2).Item("presDtl_exp_day_cost") * pdvPresList.Item(Lp1).Item("pres_day")
                        End If
                    Next
                Next
                Return dTotalHerbCost
            Catch ex As Exception
                ErrorLog.errLog(ex, "")
                Return 0
            End Try
        Else
            ' Handles every other pdbtype, by unit: each row takes one of two pricing cases, and a
            ' row that fits neither adds nothing.
            Try
                Dim dTotalHerbCost As Double = 0
                Dim dSumHerbCost As Double = 0
                Dim Excped_tc_dose As Double
                Dim EXPvsOrg As Double
                For Lp1 As Integer = 0 To pdvPresList.Count - 1
                    pdvPresDetail.RowFilter = " pres_id = '" & pdvPresList.Item(Lp1).Item("pres_id") & "'"
                    For Lp2 As Integer = 0 To pdvPresDetail.Count - 1
                        dSumHerbCost = 0
                        ' Day-cost case: it applies only when the row has a day cost and both unit
                        ' limit and unit cost are 0.
                        If pdvPresDetail.Item(Lp2).Item("presDtl_exp_day_cost") > 0 AndAlso pdvPresDetail.Item(Lp2).Item("presDtl_exp_max_unit") = 0 AndAlso pdvPresDetail.Item(Lp2).Item("presDtl_exp_unit_cost") = 0 Then
                            dSumHerbCost = pdvPresDetail.Item(Lp2).Item("presDtl_exp_day_cost") * pdvPresList.Item(Lp1).Item("pres_day")
                        ElseIf pdvPresDetail.Item(Lp2).Item("presDtl_exp_max_unit") >= 0 AndAlso pdvPresDetail.Item(Lp2).Item("presDtl_exp_unit_cost") >= 0 AndAlso pdvPresDetail.Item(Lp2).Item("presDtl_exp_day_cost") = 0 Then
                            '修正劑量單位轉換錯誤
                            Excped_tc_dose = UnitConversion(pdvPresDetail.Item(Lp2).Item("presDtl_qty"), pdvPresDetail.Item(Lp2).Item("presDtl_ratio"), pdvPresDetail.Item(Lp2).Item("presDtl_unit_" & msLang), pdtItemList.Select("herb_id = '" & pdvPresDetail.Item(Lp2).Item("herb_id") & "'")(0).Item("herb_pres_unit_" & msLang))
                            'EXPvsOrg 找出兩者間的差異量
                            EXPvsOrg = pdvPresDetail.Item(Lp2).Item("presDtl_exp_max_unit")
                            Dim dPresDay As Double = pdvPresList.Item(Lp1).Item("pres_day")
                            Dim dExpUnitCost As Double = pdvPresDetail.Item(Lp2).Item("presDtl_exp_unit_cost")
                            ' Only the dose above presDtl_exp_max_unit is charged. For example, a
                            ' converted dose of 12, a limit of 10, 7 days and a unit cost of 3
                            ' give (12 − 10) × 7 × 3 = 42; a dose at or below the limit adds 0.
                            If EXPvsOrg < Excped_tc_dose Then
                                dSumHerbCost = (Excped_tc_dose - EXPvsOrg) * dPresDay * dExpUnitCost
                            End If
                        End If
                        ' Zero or negative row amounts are never added.
                        If dSumHerbCost > 0 Then
                            dTotalHerbCost += dSumHerbCost
                        End If
                    Next
                Next
                ' Only this branch rounds, to one decimal place. A herb missing from pdtItemList
                ' makes the lookup above throw, so the whole result becomes 0.
                Return Math.Round(dTotalHerbCost, 1)
            Catch ex As Exception
                ErrorLog.errLog(ex, "")
                Return 0
            End Try
        End If
    End Function

#End Region
End Class
