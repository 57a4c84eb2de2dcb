' Works out the herb-related charges for one payment group from the fee-rule rows in pdtPresPay.
' The charges are a fee banded by ingredient cost, a fee banded by net weight, and surcharges for
' too many items or too large a total quantity. Each public function walks the undeleted
' prescriptions in pdtPresList and splits their detail rows by presDtl_dispense, where '1' is
' concentrated (granule) and '0' is raw herb. It sums each group through UnitConversion, then
' either finds a band or compares against a limit, and multiplies by GetPresDay for that
' prescription. getPresPayVal is the shared single-setting lookup behind the surcharge functions,
' while the banded fees take their band tables from GetdtRange.
Imports System.Math

Partial Public Class clsPayment

#Region "Non Set about Item usage and item cost"

    ''' <summary>
    ''' Returns the cost-banded fee summed over all prescriptions. For each dispense kind, a
    ''' prescription's ingredient cost is the sum of herb_cost / herb_weight times the converted
    ''' dose. For example, 50 / 100 × 6 = 3.0 plus a second herb at 2.0 gives 5.0. With a band of
    ''' 0–10 worth 8 and 3 days, that prescription adds 24.
    ''' </summary>
    Public Function GetPresCost _
    (ByVal piPayGrpID As Integer, _
     ByVal piMethodID As Integer, _
     ByVal pdtPresList As DataTable, _
     ByVal pdtPresDtl As DataTable, _
     ByVal pdtItemList As DataTable, _
     ByVal pdtPresPay As DataTable _
    ) As Double
        ' The whole herb table is loaded on every call; every detail herb_id must exist in it,
        ' because indexing the empty Select result at (0) below throws.
        Dim dbList As New Database("SELECT * FROM herb")
        Dim dtHerb As DataTable = dbList.DataTable
        Dim dRowHerb As DataRow
        Dim dRawFactor As Double = 0.0
        Dim dtRange_Item As DataTable
        Dim dtRange_Raw As DataTable

        Dim dPresCost As Double = 0.0
        Dim dResCost_Item As Double = 0.0
        Dim dResCost_Raw As Double = 0.0

        '判斷有無濃縮藥及草藥 '若有, 則不計算
        For Each dr As DataRow In pdtPresList.Rows
            If dr.RowState = DataRowState.Deleted Then Continue For
            ' A single prescription that mixes granule and raw details makes the whole call return
            ' 0, even if the other prescriptions are fine. The message is only shown when msLang
            ' is tc, sc or en.
            If pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '0' ").Length > 0 AndAlso _
                pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '1' ").Length > 0 Then
                Select Case msLang
                    Case "tc" : MsgBox("同一處方內含有濃縮藥及草藥，藥費未能計算", MsgBoxStyle.Exclamation, "提示")
                    Case "sc" : MsgBox("同一处方内含有浓缩药及草药，药费未能计算", MsgBoxStyle.Exclamation, "提示")
                    Case "en" : MsgBox("The prescription fee cannot be calculated if there are Granule and Raw items in same prescirption", MsgBoxStyle.Exclamation, "Warning")
                End Select

                Return 0
            End If
        Next

        ' The type argument 1 or 0 matches the presDtl_dispense values '1' and '0' used below, so
        ' each kind is priced from its own band table.
        dtRange_Item = GetdtRange(pdtPresPay, piPayGrpID, piMethodID, 1, "item_cost")  '濃縮藥
        dtRange_Raw = GetdtRange(pdtPresPay, piPayGrpID, piMethodID, 0, "item_cost")  '草藥

        dPresCost = 0.0
        dRawFactor = 0.0
        For Each dr As DataRow In pdtPresList.Rows
            If dr.RowState = DataRowState.Deleted Then Continue For
            dResCost_Item = 0.0
            dResCost_Raw = 0.0

            If pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '1' ").Length > 0 Then
                For Each drPresDtl As DataRow In pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '1'")
                    If drPresDtl.RowState = DataRowState.Deleted Then Continue For
                    dRowHerb = dtHerb.Select("herb_id = '" & drPresDtl("herb_id") & "'")(0) 'Select That Herb_ID in Table HERB
                    ' Converts the prescribed quantity into the herb's own prescription unit,
                    ' using the herb table's herb_ratio.
                    dRawFactor = UnitConversion(CDbl(drPresDtl("presDtl_qty")), CDbl(dRowHerb("herb_ratio")), drPresDtl("presDtl_unit_tc"), dRowHerb("herb_pres_unit_tc"))
                    dResCost_Item += ((dRowHerb("herb_cost") / dRowHerb("herb_weight")) * dRawFactor) '一個薬草 = ((herb cost / herb weight) * dose amount) in "濃縮藥"

                Next 'Each drPresDtl
                ' Rounding is applied only to the value compared against the bands, not to the
                ' running sum. Both band ends are inclusive, and when bands overlap the first
                ' matching row wins. Because mixed prescriptions were rejected above, at most one
                ' of the two blocks adds for a given prescription.
                If dtRange_Item.Select("item_cost_min <=" & dRounding(dResCost_Item, False) & " AND item_cost_max >=" & dRounding(dResCost_Item, False)).Length > 0 Then
                    dPresCost += (dtRange_Item.Select("item_cost_min <=" & dRounding(dResCost_Item, False) & " AND item_cost_max >=" & dRounding(dResCost_Item, False))(0)("item_cost_amt") * GetPresDay(pdtPresList, dr("pres_id"))) '當天的濃縮藥總數 * 範圍有的劑數
                Else
                    ' A cost that falls in no band adds nothing rather than failing.
                    dPresCost += 0
                End If
            End If


            If pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '0' ").Length > 0 Then
                For Each drPresDtl As DataRow In pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '0'")
                    If drPresDtl.RowState = DataRowState.Deleted Then Continue For
                    dRowHerb = dtHerb.Select("herb_id = '" & drPresDtl("herb_id") & "'")(0) 'Select That Herb_ID in Table HERB
                    dRawFactor = UnitConversion(CDbl(drPresDtl("presDtl_qty")), CDbl(dRowHerb("herb_ratio")), drPresDtl("presDtl_unit_tc"), dRowHerb("herb_pres_unit_tc"))
                    dResCost_Raw += ((dRowHerb("herb_cost") / dRowHerb("herb_weight")) * dRawFactor)
                Next 'Each drPresDtl
                If dtRange_Raw.Select("item_cost_min <=" & dRounding(dResCost_Raw, False) & " AND item_cost_max >=" & dRounding(dResCost_Raw, False)).Length > 0 Then
                    dPresCost += (dtRange_Raw.Select("item_cost_min <=" & dRounding(dResCost_Raw, False) & " AND item_cost_max >=" & dRounding(dResCost_Raw, False))(0)("item_cost_amt") * GetPresDay(pdtPresList, dr("pres_id")))
                Else
                    dPresCost += 0
                End If


            End If
        Next 'for each dr in pdtPresList.Rows

        ' The total is the sum of each prescription's band amount times its number of days.
        Return dPresCost

    End Function

    ''' <summary>
    ''' Returns the net-weight-banded fee. Granule details are summed in each herb's own
    ''' prescription unit, while raw details are all converted into the single unit chosen by the
    ''' net_weight_unit setting. The total is compared, without rounding, against net_weight_min and
    ''' net_weight_max. For example, raw doses totalling 120 in a band of 100–150 worth 10, over 2
    ''' days, add 20.
    ''' </summary>
    Public Function GetPresNetWeight _
    (ByVal piPayGrpID As Integer, _
     ByVal piMethodID As Integer, _
     ByVal pdtPresList As DataTable, _
     ByVal pdtPresDtl As DataTable, _
     ByVal pdtItemList As DataTable, _
     ByVal pdtPresPay As DataTable _
    ) As Double

        Dim dPresRawNetWeight As Double = 0
        Dim dActualNetWeight As Double = 0


        Dim sUnit As String = ""
        ' Setting value 0 selects 克 and any other value selects 錢. With no such setting, sUnit
        ' stays empty and that empty unit is what gets passed to UnitConversion for raw herbs.
        If pdtPresPay.Select("payGrp_id = '" & piPayGrpID & "' AND herbCostItem_id = '" & piMethodID & "' AND herbCostSet_type = 0 AND herbCostSet_set = 'net_weight_unit'").Length > 0 Then
            If pdtPresPay.Select("payGrp_id = '" & piPayGrpID & "' AND herbCostItem_id = '" & piMethodID & "' AND herbCostSet_type = 0 AND herbCostSet_set = 'net_weight_unit'")(0)("herbCostSet_val") = 0 Then
                sUnit = "克"
            Else
                sUnit = "錢"
            End If
        End If

        '判斷有無濃縮藥及草藥 '若有, 則不計算
        For Each dr As DataRow In pdtPresList.Rows
            ' Uses the same mixed-prescription rejection as GetPresCost: the whole result becomes
            ' 0.
            If dr.RowState = DataRowState.Deleted Then Continue For
            If pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '0' ").Length > 0 AndAlso _
                pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '1' ").Length > 0 Then
                Select Case msLang
                    Case "tc" : MsgBox("同一處方內含有濃縮藥及草藥，藥費未能計算")
                    Case "sc" : MsgBox("同一处方内含有浓缩药及草药，药费未能计算")
                    Case "en" : MsgBox("The prescription fee cannot be calculated if there are Granule and Raw items in same prescirption")
                End Select
                Return 0
            End If
        Next

        Dim dtRange_Item As DataTable = GetdtRange(pdtPresPay, piPayGrpID, piMethodID, 1, "net_weight")  '濃縮藥
        Dim dtRange_Raw As DataTable = GetdtRange(pdtPresPay, piPayGrpID, piMethodID, 0, "net_weight")  '草藥

        Dim dRowItem As DataRow
        Dim dPresCost As Double = 0

        For Each dr As DataRow In pdtPresList.Rows
            If dr.RowState = DataRowState.Deleted Then Continue For
            dPresRawNetWeight = 0
            dActualNetWeight = 0

            If pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '1' ").Length > 0 Then
                'cal the weight Chinese Medicine
                Dim arrDr() As DataRow = pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '1'")
                For Each drPresDtl As DataRow In arrDr
                    ' This looks in pdtItemList rather than the herb table, and a herb_id missing
                    ' there makes (0) throw.
                    dRowItem = pdtItemList.Select("herb_id = '" & drPresDtl("herb_id") & "'")(0)
                    dPresRawNetWeight += UnitConversion(CDbl(drPresDtl("presDtl_qty")), CDbl(dRowItem("herb_ratio")), CStr(drPresDtl("presDtl_unit_tc")), CStr(dRowItem("herb_pres_unit_tc"))) '濃縮藥不用除 pres_ratio
                Next 'Each drPresDtl

                '濃縮藥及草藥兩種WT 都使用相同setting
                If dtRange_Item.Select("net_weight_min <=" & dPresRawNetWeight & " AND net_weight_max >=" & dPresRawNetWeight).Length > 0 Then
                    ' The first inclusive band containing the weight supplies net_weight_amt,
                    ' which is then multiplied by the prescription's days.
                    dPresCost += (dtRange_Item.Select("net_weight_min <=" & dPresRawNetWeight & " AND net_weight_max >=" & dPresRawNetWeight)(0)("net_weight_amt") * GetPresDay(pdtPresList, dr("pres_id")))
                Else
                    dPresCost += 0
                End If
            End If

            If pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '0' ").Length > 0 Then
                'cal the weight Chinese Medicine
                Dim arrDr() As DataRow = pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '0'")
                For Each drPresDtl As DataRow In arrDr
                    dRowItem = pdtItemList.Select("herb_id = '" & drPresDtl("herb_id") & "'")(0)
                    ' Converting every raw herb into the same configured unit is what lets weights
                    ' of different herbs be added together.
                    dActualNetWeight += UnitConversion(CDbl(drPresDtl("presDtl_qty")), CDbl(dRowItem("herb_ratio")), CStr(drPresDtl("presDtl_unit_tc")), sUnit) 'actual amount = ratio
                Next 'Each drPresDtl

                '濃縮藥及草藥兩種WT 都使用相同setting
                If dtRange_Raw.Select("net_weight_min <=" & dActualNetWeight & " AND net_weight_max >=" & dActualNetWeight).Length > 0 Then
                    dPresCost += (dtRange_Raw.Select("net_weight_min <=" & dActualNetWeight & " AND net_weight_max >=" & dActualNetWeight)(0)("net_weight_amt") * GetPresDay(pdtPresList, dr("pres_id")))
                Else
                    dPresCost += 0
                End If
            End If

        Next
        Return dPresCost 'cal the Chinese Medicine only

    End Function 'GetPresNetWeight

    ''' <summary>
    ''' Returns the surcharge for prescriptions with more distinct detail rows than allowed, reading
    ''' settings under method id 6. Unlike the banded fees, mixed prescriptions are not rejected
    ''' here, and granule and raw limits are applied independently, so both can add. For example, a
    ''' limit of 10 with 13 granule items at 2 per item over 5 days gives 3 × 2 × 5 = 30.
    ''' </summary>
    Public Function GetAdditionalItemPresCost(ByVal piPayGrpID As Integer, ByVal piMethodID As Integer, ByVal pdtPresList As DataTable, ByVal pdtPresDtl As DataTable, _
                                            ByVal pdtPresPay As DataTable) As Double

        Dim dTotalExtraCost As Double = 0.0

        '原來計算方法
        For Each dr As DataRow In pdtPresList.Rows
            If dr.RowState = DataRowState.Deleted Then Continue For
            '濃縮藥
            If CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 6, 1, "no_of_item_active")) = 1 Then
                Dim dMaxItem As Double = CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 6, 1, "no_of_item"))
                Dim dExtraCost_Item As Double = CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 6, 1, "no_of_item_amt"))   'Per item

                ' DataTable.Select returns current rows only, so deleted details are not counted.
                Dim iCount As Integer = pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '1'").Length

                ' Only the items beyond the limit are charged, and the charge scales with the
                ' prescription's days.
                If iCount > dMaxItem Then dTotalExtraCost += ((iCount - dMaxItem) * dExtraCost_Item * GetPresDay(pdtPresList, dr("pres_id")))
            End If

            '草藥
            If CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 6, 0, "no_of_item_active")) = 1 Then
                Dim dMaxItem As Double = CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 6, 0, "no_of_item"))
                Dim dExtraCost_Item As Double = CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 6, 0, "no_of_item_amt"))   'Per item

                Dim iCount As Integer = pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '0'").Length

                If iCount > dMaxItem Then dTotalExtraCost += ((iCount - dMaxItem) * dExtraCost_Item * GetPresDay(pdtPresList, dr("pres_id")))
            End If

        Next

        Return dTotalExtraCost

    End Function

    ''' <summary>
    ''' Returns the surcharge for total quantity above a limit, reading settings under method id 7.
    ''' Granule doses are summed in each herb's own prescription unit, while raw doses are summed in
    ''' 克 or 錢 per the max_qty_unit setting. For example, a limit of 30 with a total of 36 at 0.5
    ''' per unit over 4 days gives 6 × 0.5 × 4 = 12.
    ''' </summary>
    Public Function GetAdditionalQtyPresCost(ByVal piPayGrpID As Integer, ByVal piMethodID As Integer, ByVal pdtPresList As DataTable, ByVal pdtPresDtl As DataTable, _
                                            ByVal pdtPresPay As DataTable, ByVal pdtItem As DataTable) As Double

        Dim dTotalExtraCost As Double = 0.0

        '原來計算方法
        For Each dr As DataRow In pdtPresList.Rows
            If dr.RowState = DataRowState.Deleted Then Continue For
            '濃縮藥
            If CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 7, 1, "max_qty_active")) = 1 Then
                Dim dMaxQty As Double = CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 7, 1, "max_qty"))
                Dim dExtraCost_Qty As Double = CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 7, 1, "max_qty_amt"))   'Per Unit
                Dim dTotalQty As Double = 0.0
                Dim sRawUnit As String = ""

                For Each drD As DataRow In pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '1'")
                    If pdtItem.Select("herb_id = '" & drD("herb_id") & "'").Length > 0 Then
                        sRawUnit = pdtItem.Select("herb_id = '" & drD("herb_id") & "'")(0)("herb_pres_unit_tc") '濃縮藥 -> 根據不同藥材的Default 回覆的單位 如 : 克 or 粒 or 包 or 支
                    Else
                        ' A detail whose herb is absent from pdtItem makes the whole function
                        ' return 0 at once, discarding surcharges already accumulated for earlier
                        ' prescriptions.
                        Return 0
                    End If

                    ' This conversion uses the detail row's own presDtl_ratio, not the item
                    ' table's herb_ratio that the banded functions use.
                    dTotalQty += UnitConversion(CDbl(drD("presDtl_qty")), CDbl(drD("presDtl_ratio")), drD("presDtl_unit_tc"), sRawUnit)
                Next

                If dTotalQty > dMaxQty Then dTotalExtraCost += ((dTotalQty - dMaxQty) * dExtraCost_Qty * GetPresDay(pdtPresList, dr("pres_id")))
            End If

            '草藥
            If CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 7, 0, "max_qty_active")) = 1 Then
                Dim dMaxQty As Double = CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 7, 0, "max_qty"))
                Dim dExtraCost_Qty As Double = CDbl(getPresPayVal(pdtPresPay, piPayGrpID, 7, 0, "max_qty_amt"))   'Per Unit
                Dim sRawUnit As String = getPresPayVal(pdtPresPay, piPayGrpID, 7, 0, "max_qty_unit") '克 or 錢
                Dim dTotalQty As Double = 0.0
                Dim sRawUnit_Detail As String = ""

                For Each drD As DataRow In pdtPresDtl.Select("pres_id = '" & dr("pres_id") & "' AND presDtl_dispense = '0'")
                    If pdtItem.Select("herb_id = '" & drD("herb_id") & "'").Length > 0 Then
                        sRawUnit_Detail = pdtItem.Select("herb_id = '" & drD("herb_id") & "'")(0)("herb_pres_unit_tc")
                    Else
                        Return 0
                    End If

                    ' max_qty_unit is read through getPresPayVal, so it arrives as a formatted
                    ' number. A value of 0 means 克 and anything else means 錢.
                    dTotalQty += UnitConversion(CDbl(drD("presDtl_qty")), CDbl(drD("presDtl_ratio")), drD("presDtl_unit_tc"), IIf(CDbl(sRawUnit) = 0, "克", "錢"))  '草藥統一計算時, 先trans 成 克 or 錢
                Next

                ' The excess over the limit is charged per unit and per day, in the same way as
                ' the granule branch.
                If dTotalQty > dMaxQty Then dTotalExtraCost += ((dTotalQty - dMaxQty) * dExtraCost_Qty * GetPresDay(pdtPresList, dr("pres_id")))
            End If

        Next

        Return dTotalExtraCost

    End Function

    ''' <summary>
    ''' Looks up one fee-rule value by payment group, method id, dispense type and setting name. The
    ''' first matching row's herbCostSet_val is returned formatted with sCostDoubleFormat. With no
    ''' match it returns 0, which becomes the string "0", so callers can always apply CDbl.
    ''' </summary>
    Private Function getPresPayVal _
    (ByVal pdtPresPay As DataTable, _
     ByVal piPayGrpID As Integer, _
     ByVal piMethodID As Integer, _
     ByVal piSetType As Integer, _
     ByVal psSetSet As String _
    ) As String
        ' The ids are compared as unquoted numbers here, while the other functions in this class
        ' quote them in their filters.
        If pdtPresPay.Select("payGrp_id = " & piPayGrpID & " AND herbCostItem_id = " & piMethodID & " AND herbCostSet_type = " & piSetType & " AND herbCostSet_set = '" & psSetSet & "'").Length > 0 Then
            Return Format(CDbl(pdtPresPay.Select("payGrp_id = " & piPayGrpID & " AND herbCostItem_id = " & piMethodID & " AND herbCostSet_type = " & piSetType & " AND herbCostSet_set = '" & psSetSet & "'")(0)("herbCostSet_val")), sCostDoubleFormat)
        Else
            Return 0
        End If
    End Function

#End Region

End Class
