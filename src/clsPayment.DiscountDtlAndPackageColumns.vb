' Sets up the columns of three DataGridView grids used in payment handling: discount detail rows,
' a patient's packages, and the contents of a package. Each method switches on the class's msLang
' and adds columns through GridHelper.addColumn, one call per column, keyed by data property name.
' Every language branch of a method adds the same set of property names. The branches differ only
' in the header captions and in which of the tc/sc/en name columns comes first and carries the
' caption. The methods share nothing except msLang and the class's sCostDoubleFormat and
' cSelectForeColor values.
Imports HealthOnline.Lib
Imports HealthOnline.Lib.DAL
Imports HealthOnline.Lib.DBA.ConditionObject

Partial Public Class clsPayment

#Region "variables"

#End Region

#Region "DataGridView column def"

    ''' <summary>
    ''' Adds the discount detail columns for the current language, then sets the selection colour of
    ''' the payDtl_combined column. For example, with msLang "sc" the caption 名称 goes on
    ''' payDtl_name_sc as the ninth column, and payDtl_name_tc and payDtl_name_en follow with empty
    ''' captions. With "en", "Item Name" goes on payDtl_name_en. Because the name columns are
    ''' ordered per language, code that finds a name column by a fixed index gets a different
    ''' language in each branch; finding it by DataPropertyName works in all of them.
    ''' </summary>
    Public Sub AddDiscountDtlColumns(ByVal pdgDiscountDtl As DataGridView)
        ' Only the exact values "tc", "sc" and "en" select their own branch; any other value falls
        ' to Case Else, which uses the traditional Chinese captions.
        Select Case msLang
            Case "tc"
                GridHelper.addColumn(pdgDiscountDtl, "收費編號", "pay_id")
                GridHelper.addColumn(pdgDiscountDtl, "登記編號", "reg_id")
                GridHelper.addColumn(pdgDiscountDtl, "項目編號", "payDtl_id")
                GridHelper.addColumn(pdgDiscountDtl, "次序", "payDtl_order")
                GridHelper.addColumn(pdgDiscountDtl, "類型", "payDtl_type")
                GridHelper.addColumn(pdgDiscountDtl, "級別", "payDtl_class")
                GridHelper.addColumn(pdgDiscountDtl, "組別ID", "payGrp_id")
                GridHelper.addColumn(pdgDiscountDtl, "項目ID", "payItem_id")
                ' The captioned name column is added with an explicit width of 140. The other two
                ' language name columns follow with empty captions, so all three name fields still
                ' get a column.
                GridHelper.addColumn(pdgDiscountDtl, "名稱", "payDtl_name_tc", 140, , True)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_name_sc")
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_name_en")
                ' The display-only amount columns take DAO.aryColumnStyle.colDisplayOnly as the
                ' last argument. The cost amounts (prepaid_amt, subtotal and original_amt) also
                ' take sCostDoubleFormat as the format, so changing that value changes how all
                ' three are shown.
                GridHelper.addColumn(pdgDiscountDtl, "已預繳", "payDtl_prepaid", 85, 4, , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "預繳金額", "payDtl_prepaid_amt", 85, 0, , False, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "折實金額", "payDtl_discounted_amt", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                ' Among the amount columns, only payDtl_amt is added without the colDisplayOnly
                ' style.
                GridHelper.addColumn(pdgDiscountDtl, "金額", "payDtl_amt", , , , True, , , )
                ' The patpack_used property also appears in AddPatientPackageColumns, where it is
                ' likewise captioned as the remaining count.
                GridHelper.addColumn(pdgDiscountDtl, "尚餘", "patpack_used", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                ' The formula sign and formula value columns come directly before payDtl_combined
                ' in every branch. The loop at the end of this method singles out payDtl_combined
                ' by that property name.
                GridHelper.addColumn(pdgDiscountDtl, "算式符號", "payDtl_formula", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "算式數字", "payDtl_val", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "算式", "payDtl_combined", 85, 0, True, False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "優惠金額", "payDtl_subtotal", 85, 0, True, True, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                ' In every branch the staff columns are added in tc, sc, en order, and the caption
                ' always sits on payDtl_staff_tc. The name columns are different: they put the
                ' current language first.
                GridHelper.addColumn(pdgDiscountDtl, "員工", "payDtl_staff_tc", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_staff_sc", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_staff_en", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_prepaid", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_original_amt", , , , False, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                ' This is the last column in every branch. Keep the property name spelled
                ' patPack_id as written here; AddPatientPackageColumns uses patpack_id for its own
                ' column.
                GridHelper.addColumn(pdgDiscountDtl, "", "patPack_id", , , , False)

            ' The simplified Chinese branch adds the same properties in the same order as "tc".
            ' Only the captions change, and payDtl_name_sc moves to the front of the name columns.
            Case "sc"
                GridHelper.addColumn(pdgDiscountDtl, "收费编号", "pay_id")
                GridHelper.addColumn(pdgDiscountDtl, "登记编号", "reg_id")
                GridHelper.addColumn(pdgDiscountDtl, "项目编号", "payDtl_id")
                GridHelper.addColumn(pdgDiscountDtl, "次序", "payDtl_order")
                GridHelper.addColumn(pdgDiscountDtl, "类型", "payDtl_type")
                GridHelper.addColumn(pdgDiscountDtl, "级别", "payDtl_class")
                GridHelper.addColumn(pdgDiscountDtl, "组别ID", "payGrp_id")
                GridHelper.addColumn(pdgDiscountDtl, "项目ID", "payItem_id")
                GridHelper.addColumn(pdgDiscountDtl, "名称", "payDtl_name_sc", 140, , True)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_name_tc")
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_name_en")
                GridHelper.addColumn(pdgDiscountDtl, "已预缴", "payDtl_prepaid", 85, 4, , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "预缴金额", "payDtl_prepaid_amt", 85, , , False, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "折實金額", "payDtl_discounted_amt", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "金额", "payDtl_amt", , , , True, , , )
                GridHelper.addColumn(pdgDiscountDtl, "尚余", "patpack_used", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "算式符号", "payDtl_formula", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "算式数字", "payDtl_val", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "算式", "payDtl_combined", 85, 0, True, True, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "优惠金额", "payDtl_subtotal", 85, 0, True, True, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "员工", "payDtl_staff_tc", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_staff_sc", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_staff_en", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_prepaid", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_original_amt", , , , False, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "", "patPack_id", , , , False)

            ' The English branch puts the caption on payDtl_name_en and follows it with the tc and
            ' sc name columns. All other columns keep the shared order.
            Case "en"
                GridHelper.addColumn(pdgDiscountDtl, "Pay. ID", "pay_id")
                GridHelper.addColumn(pdgDiscountDtl, "Reg. ID", "reg_id")
                GridHelper.addColumn(pdgDiscountDtl, "Item ID", "payDtl_id")
                GridHelper.addColumn(pdgDiscountDtl, "Order", "payDtl_order")
                GridHelper.addColumn(pdgDiscountDtl, "Type", "payDtl_type")
                GridHelper.addColumn(pdgDiscountDtl, "Class", "payDtl_class")
                GridHelper.addColumn(pdgDiscountDtl, "Group ID", "payGrp_id")
                GridHelper.addColumn(pdgDiscountDtl, "Item ID", "payItem_id")
                GridHelper.addColumn(pdgDiscountDtl, "Item Name", "payDtl_name_en", 140, , True)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_name_tc")
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_name_sc")
                GridHelper.addColumn(pdgDiscountDtl, "Prepaid", "payDtl_prepaid", 85, 4, , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "Amount", "payDtl_prepaid_amt", 85, , , False, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "Actual", "payDtl_discounted_amt", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "Amount", "payDtl_amt", , , , True, , , )
                GridHelper.addColumn(pdgDiscountDtl, "Remaining", "patpack_used", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "Formula", "payDtl_formula", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "Value", "payDtl_val", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "Formula", "payDtl_combined", 85, 0, True, True, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "Sub-total", "payDtl_subtotal", 85, 0, True, True, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "Staff", "payDtl_staff_tc", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_staff_sc", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_staff_en", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_prepaid", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_original_amt", , , , False, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "", "patPack_id", , , , False)

            ' Case Else repeats the traditional Chinese layout, so an edit to the "tc" branch must
            ' be copied here as well, or unrecognised language values will get a different grid.
            Case Else
                GridHelper.addColumn(pdgDiscountDtl, "收費編號", "pay_id")
                GridHelper.addColumn(pdgDiscountDtl, "登記編號", "reg_id")
                GridHelper.addColumn(pdgDiscountDtl, "項目編號", "payDtl_id")
                GridHelper.addColumn(pdgDiscountDtl, "次序", "payDtl_order")
                GridHelper.addColumn(pdgDiscountDtl, "類型", "payDtl_type")
                GridHelper.addColumn(pdgDiscountDtl, "級別", "payDtl_class")
                GridHelper.addColumn(pdgDiscountDtl, "組別ID", "payGrp_id")
                GridHelper.addColumn(pdgDiscountDtl, "項目ID", "payItem_id")
                GridHelper.addColumn(pdgDiscountDtl, "名稱", "payDtl_name_tc", 140, , True)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_name_sc")
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_name_en")
                GridHelper.addColumn(pdgDiscountDtl, "已預繳", "payDtl_prepaid", 85, 4, , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "預繳金額", "payDtl_prepaid_amt", 85, 0, , False, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "折實金額", "payDtl_discounted_amt", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "金額", "payDtl_amt", , , , True, , , )
                GridHelper.addColumn(pdgDiscountDtl, "尚餘", "patpack_used", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "算式符號", "payDtl_formula", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "算式數字", "payDtl_val", , , , False, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "算式", "payDtl_combined", 85, 0, True, True, , , DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "優惠金額", "payDtl_subtotal", 85, 0, True, True, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "員工", "payDtl_staff_tc", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_staff_sc", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_staff_en", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_prepaid", , , , False)
                GridHelper.addColumn(pdgDiscountDtl, "", "payDtl_original_amt", , , , False, , sCostDoubleFormat, DAO.aryColumnStyle.colDisplayOnly)
                GridHelper.addColumn(pdgDiscountDtl, "", "patPack_id", , , , False)
        End Select

        ' This loop runs after the Select Case because it needs the columns already added; on a
        ' grid with no columns it does nothing. It checks each column's DataPropertyName. Only
        ' payDtl_combined is handled, and the other columns are left unchanged.
        For i = 0 To pdgDiscountDtl.ColumnCount - 1
            With pdgDiscountDtl
                Select Case .Columns.Item(i).DataPropertyName
                    Case "payDtl_combined"
                        ' The colour is applied only when the column is not ReadOnly. Whether it
                        ' is read-only comes from the arguments passed to GridHelper.addColumn
                        ' above, so changing those arguments decides whether this colour takes
                        ' effect.
                        If Not .Columns.Item(i).ReadOnly Then
                            .Columns.Item(i).DefaultCellStyle.SelectionForeColor = cSelectForeColor

                        End If

                End Select
            End With
        Next

    End Sub
    ''' <summary>
    ''' Adds the patient package columns for the current language; no existing columns are removed
    ''' first. In every branch the package-name caption sits on patpack_pack_name_tc, while the
    ''' item-name caption follows the language. For example, "en" puts "Package name" over
    ''' patpack_pack_name_tc but "Item Name" over patpack_packDtl_name_en. The other columns keep
    ''' the same order in all four branches.
    ''' </summary>
    Public Sub AddPatientPackageColumns(ByVal pdgPackage As DataGridView)
        Select Case msLang
            Case "tc"
                GridHelper.addColumn(pdgPackage, "病人編號", "pat_id")
                GridHelper.addColumn(pdgPackage, "收費編號", "pay_id")
                GridHelper.addColumn(pdgPackage, "套票ID", "patpack_id")
                GridHelper.addColumn(pdgPackage, "套票", "patpack_pack_name_tc")
                GridHelper.addColumn(pdgPackage, "", "patpack_pack_name_sc")
                GridHelper.addColumn(pdgPackage, "", "patpack_pack_name_en")
                ' The item-name column is added with a width of 95 and the same two True arguments
                ' as the patpack_used and patpack_total columns below. These three are the only
                ' columns in this method given an explicit width.
                GridHelper.addColumn(pdgPackage, "項目", "patpack_packDtl_name_tc", 95, , True, True)
                GridHelper.addColumn(pdgPackage, "", "patpack_packDtl_name_sc")
                GridHelper.addColumn(pdgPackage, "", "patpack_packDtl_name_en")
                GridHelper.addColumn(pdgPackage, "項目金額", "patpack_packDtl_amt")
                ' patpack_used and patpack_total sit side by side, both 65 wide, so the remaining
                ' count appears right next to the total count.
                GridHelper.addColumn(pdgPackage, "剩餘", "patpack_used", 65, , True, True)
                GridHelper.addColumn(pdgPackage, "次數", "patpack_total", 65, , True, True)
                ' The expiry date column is always added last, with False in the same argument
                ' position that several discount detail columns also pass.
                GridHelper.addColumn(pdgPackage, "過期日期", "patpack_expiry_dt", , , , False)

            ' The simplified Chinese branch keeps patpack_pack_name_tc first and captioned. Only
            ' the item name columns are reordered to put payDtl_name_sc, here
            ' patpack_packDtl_name_sc, first.
            Case "sc"
                GridHelper.addColumn(pdgPackage, "病人编号", "pat_id")
                GridHelper.addColumn(pdgPackage, "收费编号", "pay_id")
                GridHelper.addColumn(pdgPackage, "套票ID", "patpack_id")
                GridHelper.addColumn(pdgPackage, "套票", "patpack_pack_name_tc")
                GridHelper.addColumn(pdgPackage, "", "patpack_pack_name_sc")
                GridHelper.addColumn(pdgPackage, "", "patpack_pack_name_en")
                GridHelper.addColumn(pdgPackage, "项目", "patpack_packDtl_name_sc", 95, , True, True)
                GridHelper.addColumn(pdgPackage, "", "patpack_packDtl_name_tc")
                GridHelper.addColumn(pdgPackage, "", "patpack_packDtl_name_en")
                GridHelper.addColumn(pdgPackage, "项目金额", "patpack_packDtl_amt")
                GridHelper.addColumn(pdgPackage, "剩余", "patpack_used", 65, , True, True)
                GridHelper.addColumn(pdgPackage, "次数", "patpack_total", 65, , True, True)
                GridHelper.addColumn(pdgPackage, "过期日期", "patpack_expiry_dt", , , , False)

            ' The English branch still captions the tc package-name column. Only the item name
            ' uses the _en column first.
            Case "en"
                GridHelper.addColumn(pdgPackage, "Paitent ID", "pat_id")
                GridHelper.addColumn(pdgPackage, "Payment ID", "pay_id")
                GridHelper.addColumn(pdgPackage, "Package ID", "patpack_id")
                GridHelper.addColumn(pdgPackage, "Package name", "patpack_pack_name_tc")
                GridHelper.addColumn(pdgPackage, "", "patpack_pack_name_sc")
                GridHelper.addColumn(pdgPackage, "", "patpack_pack_name_en")
                GridHelper.addColumn(pdgPackage, "Item Name", "patpack_packDtl_name_en", 95, , True, True)
                GridHelper.addColumn(pdgPackage, "", "patpack_packDtl_name_tc")
                GridHelper.addColumn(pdgPackage, "", "patpack_packDtl_name_sc")
                GridHelper.addColumn(pdgPackage, "Amount", "patpack_packDtl_amt")
                GridHelper.addColumn(pdgPackage, "Remaining", "patpack_used", 65, , True, True)
                GridHelper.addColumn(pdgPackage, "Total", "patpack_total", 65, , True, True)
                GridHelper.addColumn(pdgPackage, "Expiry Date", "patpack_expiry_dt", , , , False)

            ' Case Else repeats the "tc" layout, so any value of msLang other than "tc", "sc" or
            ' "en" gets the traditional Chinese captions.
            Case Else
                GridHelper.addColumn(pdgPackage, "病人編號", "pat_id")
                GridHelper.addColumn(pdgPackage, "收費編號", "pay_id")
                GridHelper.addColumn(pdgPackage, "套票ID", "patpack_id")
                GridHelper.addColumn(pdgPackage, "套票", "patpack_pack_name_tc")
                GridHelper.addColumn(pdgPackage, "", "patpack_pack_name_sc")
                GridHelper.addColumn(pdgPackage, "", "patpack_pack_name_en")
                GridHelper.addColumn(pdgPackage, "項目", "patpack_packDtl_name_tc", 95, , True, True)
                GridHelper.addColumn(pdgPackage, "", "patpack_packDtl_name_sc")
                GridHelper.addColumn(pdgPackage, "", "patpack_packDtl_name_en")
                GridHelper.addColumn(pdgPackage, "項目金額", "patpack_packDtl_amt")
                GridHelper.addColumn(pdgPackage, "剩餘", "patpack_used", 65, , True, True)
                GridHelper.addColumn(pdgPackage, "次數", "patpack_total", 65, , True, True)
                GridHelper.addColumn(pdgPackage, "過期日期", "patpack_expiry_dt", , , , False)

        End Select

    End Sub
    ''' <summary>
    ''' Adds the seven columns of a package's contents: the package and content ids, the order,
    ''' three name columns with the current language first, and the quantity. For example, with
    ''' msLang "en" the caption "Item Name" goes on packDtl_name_en, 100 wide, followed by
    ''' packDtl_name_tc and packDtl_name_sc with empty captions. The quantity is then captioned
    ''' "Qty.".
    ''' </summary>
    Public Sub AddPackageDetailColumn(ByVal pdgPackageDetail As DataGridView)
        Select Case msLang
            Case "tc"
                GridHelper.addColumn(pdgPackageDetail, "套票ID", "pack_id")
                GridHelper.addColumn(pdgPackageDetail, "套票內容ID", "packDtl_id")
                GridHelper.addColumn(pdgPackageDetail, "次序", "packDtl_order")
                ' The name column gets the wider width of 100, and the quantity column below gets
                ' 30. These are the only two columns here with explicit widths.
                GridHelper.addColumn(pdgPackageDetail, "項目", "packDtl_name_tc", 100, , True, True)
                GridHelper.addColumn(pdgPackageDetail, "", "packDtl_name_sc")
                GridHelper.addColumn(pdgPackageDetail, "", "packDtl_name_en")
                GridHelper.addColumn(pdgPackageDetail, "數量", "packDtl_total_amt", 30, , True, True)

            Case "sc"
                GridHelper.addColumn(pdgPackageDetail, "套票ID", "pack_id")
                GridHelper.addColumn(pdgPackageDetail, "套票内容ID", "packDtl_id")
                GridHelper.addColumn(pdgPackageDetail, "次序", "packDtl_order")
                GridHelper.addColumn(pdgPackageDetail, "项目", "packDtl_name_sc", 100, , True, True)
                GridHelper.addColumn(pdgPackageDetail, "", "packDtl_name_tc")
                GridHelper.addColumn(pdgPackageDetail, "", "packDtl_name_en")
                GridHelper.addColumn(pdgPackageDetail, "数量", "packDtl_total_amt", 30, , True, True)

            Case "en"
                GridHelper.addColumn(pdgPackageDetail, "Package ID", "pack_id")
                GridHelper.addColumn(pdgPackageDetail, "Item ID", "packDtl_id")
                GridHelper.addColumn(pdgPackageDetail, "Order", "packDtl_order")
                GridHelper.addColumn(pdgPackageDetail, "Item Name", "packDtl_name_en", 100, , True, True)
                GridHelper.addColumn(pdgPackageDetail, "", "packDtl_name_tc")
                GridHelper.addColumn(pdgPackageDetail, "", "packDtl_name_sc")
                GridHelper.addColumn(pdgPackageDetail, "Qty.", "packDtl_total_amt", 30, , True, True)

            ' Case Else matches the "tc" branch column for column, so both must be edited
            ' together.
            Case Else
                GridHelper.addColumn(pdgPackageDetail, "套票ID", "pack_id")
                GridHelper.addColumn(pdgPackageDetail, "套票內容ID", "packDtl_id")
                GridHelper.addColumn(pdgPackageDetail, "次序", "packDtl_order")
                GridHelper.addColumn(pdgPackageDetail, "項目", "packDtl_name_tc", 100, , True, True)
                GridHelper.addColumn(pdgPackageDetail, "", "packDtl_name_sc")
                GridHelper.addColumn(pdgPackageDetail, "", "packDtl_name_en")
                GridHelper.addColumn(pdgPackageDetail, "數量", "packDtl_total_amt", 30, , True, True)

        End Select

    End Sub


#End Region

End Class
