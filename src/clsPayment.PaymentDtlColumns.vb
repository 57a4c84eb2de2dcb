' Builds the column layout of the payment detail grid: it clears any earlier columns, loads
' payment discounts from the database into a list of labels, then adds a fixed set of bound
' columns whose header text follows the language code in msLang. The mode flag passed in changes
' only the arguments given to the discounted amount, prepaid amount and subtotal columns, so the
' grid can be rebuilt for the other mode by calling the method again. Once the columns exist,
' editable amount and formula columns get the shared selection text colour and automatic column
' generation is switched off, so data bound later fills only these columns, matched by data
' property name.
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class clsPayment

    ''' <summary>
    ''' Rebuilds pdgPaymentDtl from scratch on every call and returns nothing; all of its effect is
    ''' on the grid passed in, and pbPrePaymentMode is handed straight to GridHelper.addColumn for
    ''' three of the columns.
    ''' </summary>
    Public Sub AddPaymentDtlColumns(ByVal pdgPaymentDtl As DataGridView, pbPrePaymentMode As Boolean)

        ' Columns and data source are dropped only when the grid already has columns; a grid with
        ' none keeps whatever DataSource it had. Clearing first stops a second call from stacking
        ' a second copy of every column.
        If pdgPaymentDtl.Columns.Count > 0 Then
            pdgPaymentDtl.Columns.Clear()
            pdgPaymentDtl.DataSource = Nothing
        End If

        ' The discount rows come from the query text returned by
        ' clsSQL.fetchPaymentDiscount(False) and are read through the DataTable of a Database
        ' object, so the query runs again on every call.
        Dim clsDB As New Database(clsSQL.fetchPaymentDiscount(False))

        Dim drDiscounts As DataTable = clsDB.DataTable

        ' A List keeps insertion order, so the labels stay in the order the query returned its
        ' rows, after the fixed first entry.
        Dim slDiscounts As New List(Of String)
        ' The fixed first label stands for no discount and uses the same name(*multiplier) shape
        ' as the database rows, with a multiplier of 1.
        slDiscounts.Add("无折扣(*1)")

        For Each dr As DataRow In drDiscounts.Rows
            ' Only rows whose payDisct_formula equals "*" become labels, because the label text
            ' has a form only for multiplication; rows with any other formula are skipped.
            If dr("payDisct_formula") = "*" Then
                ' The label joins the simplified Chinese name with the value whatever msLang is;
                ' for example, a row named A with payDisct_val 0.9 gives "A(*0.9)".
                Dim sDisct As String = String.Format("{0}(*{1})", dr("payDisct_name_sc"), dr("payDisct_val"))
                ' Identical text is added once, so two rows with the same name and value yield one
                ' entry, and a row that renders exactly like the no-discount label does not repeat
                ' it.
                If Not slDiscounts.Contains(sDisct) Then
                    slDiscounts.Add(sDisct)
                End If
            End If
        Next

        ' Every branch binds the same data property names, except that the "sc" branch adds one
        ' more; what differs is the header text and which name column gets width 100 and True in
        ' the sixth argument.
        Select Case msLang

            Case "tc"

                ' Columns given width 0 and False in the sixth argument carry keys and values for
                ' the bound rows; their header text still follows the language.
                GridHelper.addColumn(pdgPaymentDtl, "收費編號", "pay_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "項目編號", "payDtl_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "次序", "payDtl_order", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "類型", "payDtl_type", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "級別", "payDtl_class", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "組別ID", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "項目ID", "payItem_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' The name column that matches the language is the one given width 100 and True in
                ' the sixth argument; the other two language variants are still added, so rows
                ' bound later keep all three names.
                GridHelper.addColumn(pdgPaymentDtl, "名稱", "payDtl_name_tc", 100, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_name_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_name_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "尚餘", "patpack_used", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                ' payDtl_prepaid is the only column passed 4 in the fifth argument, and one of
                ' only two centred columns across the layouts.
                GridHelper.addColumn(pdgPaymentDtl, "已預繳", "payDtl_prepaid", 85, 4, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleCenter, Nothing)
                ' Money columns pass sCostDoubleFormat as their format, so amounts share one
                ' display format in all four layouts.
                GridHelper.addColumn(pdgPaymentDtl, "金額", "payDtl_amt", 85, 0, True, False, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "算式", "payDtl_combined", 85, 0, True, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                ' pbPrePaymentMode sets the sixth argument here, and its negation sets the seventh
                ' argument of payDtl_prepaid_amt and the sixth of payDtl_subtotal. With the flag
                ' True these three get True, False and False; with the flag False each one flips.
                GridHelper.addColumn(pdgPaymentDtl, "折實金額", "payDtl_discounted_amt", 85, 0, pbPrePaymentMode, True, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "預繳金額", "payDtl_prepaid_amt", 85, 0, True, Not pbPrePaymentMode, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                ' payDtl_formula and payDtl_val are added with width 0, while payDtl_combined
                ' above gets width 85.
                GridHelper.addColumn(pdgPaymentDtl, "算式符號", "payDtl_formula", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "算式數字", "payDtl_val", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "小計", "payDtl_subtotal", 85, 0, Not pbPrePaymentMode, True, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                ' Staff names come in three language columns, like item names, but none of them
                ' gets a width or True in the sixth argument in any branch.
                GridHelper.addColumn(pdgPaymentDtl, "員工", "payDtl_staff_tc", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_staff_sc", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_staff_en", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' patPack_id is the last column added in every branch, with an empty header.
                GridHelper.addColumn(pdgPaymentDtl, "", "patPack_id", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)

            ' Apart from the header text, this layout differs from the others only by the
            ' payment_discount column.
            Case "sc"

                GridHelper.addColumn(pdgPaymentDtl, "收费编号", "pay_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "项目编号", "payDtl_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "次序", "payDtl_order", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "类型", "payDtl_type", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "级别", "payDtl_class", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "组别ID", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "项目ID", "payItem_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' Here the simplified Chinese name is the one shown, so the traditional name ahead
                ' of it gets width 0.
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_name_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "名称", "payDtl_name_sc", 100, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_name_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "尚余", "patpack_used", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "已预缴", "payDtl_prepaid", 85, 4, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleCenter, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "金额", "payDtl_amt", 85, 0, True, False, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                ' This is the only place slDiscounts is used: its labels go in as an array in the
                ' last argument, with 3 in the fifth argument. From here on, column positions in
                ' this layout are one higher than in the others, so code that reaches columns by
                ' name is unaffected, but code that uses an index is not.
                GridHelper.addColumn(pdgPaymentDtl, "折扣项", "payment_discount", 85, 3, True, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, slDiscounts.ToArray)
                GridHelper.addColumn(pdgPaymentDtl, "算式", "payDtl_combined", 85, 0, True, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "折实金额", "payDtl_discounted_amt", 85, 0, pbPrePaymentMode, True, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "预缴金额", "payDtl_prepaid_amt", 85, 0, True, Not pbPrePaymentMode, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "算式符号", "payDtl_formula", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "算式数字", "payDtl_val", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "小计", "payDtl_subtotal", 85, 0, Not pbPrePaymentMode, True, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "员工", "payDtl_staff_tc", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_staff_sc", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_staff_en", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "patPack_id", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)

            ' The English layout orders the name columns English, traditional, simplified, so
            ' those three sit in different positions than in the Chinese layouts, though the set
            ' of names is the same.
            Case "en"

                GridHelper.addColumn(pdgPaymentDtl, "Payment ID", "pay_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Item ID", "payDtl_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Ordering", "payDtl_order", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Type", "payDtl_type", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Class", "payDtl_class", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Pay. Grp. ID", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Item ID", "payItem_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Item Name", "payDtl_name_en", 100, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_name_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_name_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Remaining", "patpack_used", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Prepaid", "payDtl_prepaid", 85, 4, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleCenter, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Amount", "payDtl_amt", 85, 0, True, False, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Formula", "payDtl_combined", 85, 0, True, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Actual", "payDtl_discounted_amt", 85, 0, pbPrePaymentMode, True, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                ' The header "Prepaid" appears twice, for payDtl_prepaid and payDtl_prepaid_amt,
                ' and "Formula" appears twice, for payDtl_combined and payDtl_formula; only the
                ' data property names tell these columns apart.
                GridHelper.addColumn(pdgPaymentDtl, "Prepaid", "payDtl_prepaid_amt", 85, 0, True, Not pbPrePaymentMode, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Formula", "payDtl_formula", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Value", "payDtl_val", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Sub-total", "payDtl_subtotal", 85, 0, Not pbPrePaymentMode, True, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "Staff", "payDtl_staff_tc", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_staff_sc", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_staff_en", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "patPack_id", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)

            ' Any other msLang value gets the traditional Chinese headers, matching the "tc"
            ' branch column for column.
            Case Else

                GridHelper.addColumn(pdgPaymentDtl, "收費編號", "pay_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "項目編號", "payDtl_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "次序", "payDtl_order", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "類型", "payDtl_type", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "級別", "payDtl_class", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "組別ID", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "項目ID", "payItem_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "名稱", "payDtl_name_tc", 100, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_name_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_name_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "尚餘", "patpack_used", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "已預繳", "payDtl_prepaid", 85, 4, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleCenter, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "金額", "payDtl_amt", 85, 0, True, False, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "算式", "payDtl_combined", 85, 0, True, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "折實金額", "payDtl_discounted_amt", 85, 0, pbPrePaymentMode, True, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "預繳金額", "payDtl_prepaid_amt", 85, 0, True, Not pbPrePaymentMode, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "算式符號", "payDtl_formula", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "算式數字", "payDtl_val", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "小計", "payDtl_subtotal", 85, 0, Not pbPrePaymentMode, True, 0, sCostDoubleFormat, DataGridViewContentAlignment.MiddleRight, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "員工", "payDtl_staff_tc", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_staff_sc", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "payDtl_staff_en", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPaymentDtl, "", "patPack_id", 0, 0, False, False, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)

        End Select

        ' Runs after the Select so it sees whichever layout was added. It finds columns by
        ' DataPropertyName rather than by position, so the extra discount column in the "sc"
        ' layout does not shift it.
        For i = 0 To pdgPaymentDtl.ColumnCount - 1
            With pdgPaymentDtl
                Select Case .Columns(i).DataPropertyName
                    Case "payDtl_amt", "payDtl_combined", "payDtl_prepaid_amt"
                        ' Only columns that are not read-only at this point get cSelectForeColor
                        ' as their selected text colour; the rest keep the default. Whether
                        ' payDtl_prepaid_amt qualifies therefore depends on how addColumn set
                        ' ReadOnly for it in the current mode.
                        If Not .Columns(i).ReadOnly Then .Columns(i).DefaultCellStyle.SelectionForeColor = cSelectForeColor
                End Select
            End With
        Next
        ' Set last, after the columns are in place. With it False, a DataSource bound later fills
        ' only the columns defined above, matched by DataPropertyName, and source fields without a
        ' matching column stay out of the grid.
        pdgPaymentDtl.AutoGenerateColumns = False
    End Sub

End Class
