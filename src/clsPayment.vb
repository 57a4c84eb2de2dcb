' Loads the charge settings a payment screen works with and builds the column layouts of its
' payment-item and discount grids. The constructor runs first: it reads the rounding step, the tax
' default, the tax rate and three tax names from the general_setting table into fields, and picks
' the cost format string. If any step fails, the constructor logs the exception and passes it on.
' The two column methods later read the language code the constructor stored and add a fixed
' column list to a DataGridView through GridHelper, one Select Case branch per language. The tax
' fields are public, so callers read them straight off the object once it is built.
Partial Public Class clsPayment
    ''' <summary>
    ''' Used only in the constructor's Catch block, where the exception is logged before it is
    ''' thrown again.
    ''' </summary>
    Protected ErrorLog As New DLL_Error_Log.clsErrorLog()
    ''' <summary>
    ''' Every grid column in both layout methods is added through this helper's addColumn, always
    ''' with the same trailing arguments: 0, Nothing, left-middle alignment and Nothing.
    ''' </summary>
    Protected GridHelper As New DLL_Others.clsOther()
    Dim clsSQL As New DLL_SQL.clsSQL()
    Dim db As New Database()
    ''' <summary>
    ''' Filled from the constructor's psDBType, which is "0" when the caller leaves it out.
    ''' </summary>
    Dim dbType As String
    Public encryptKey As String = "ENCRYPTION_KEY_PLACEHOLDER"

    Dim cSelectForeColor As Color = Color.LightSalmon

    ''' <summary>
    ''' Starts at 1 and stays 1 when general_setting has no pay_rounding row. Otherwise the
    ''' constructor overwrites it with that row's value.
    ''' </summary>
    Dim iRounding As Integer = 1
    ''' <summary>
    ''' Chooses the header language in both layout methods. "tc" and "sc" pick the Chinese headers,
    ''' "en" picks English, and any other code, for example "fr", falls to Case Else, which repeats
    ''' the "tc" layout.
    ''' </summary>
    Dim msLang As String = "tc"


    Dim miGuard As String = 0

    ''' <summary>
    ''' Keeps its 0 default, like the rate and the three names below, when no row name matches the
    ''' constructor's tax_ LIKE query.
    ''' </summary>
    Public iTax As Integer = 0
    ''' <summary>
    ''' Holds the rate as a percentage with one decimal, not the stored fraction. A stored 0.05
    ''' becomes 5.0 and a stored 0.12 becomes 12.0.
    ''' </summary>
    Public iTaxRate As Double = 0.00
    Public iTaxName_tc As String = ""
    Public iTaxName_sc As String = ""
    Public iTaxName_en As String = ""

    Private isChinaVer As Boolean = False
    ''' <summary>
    ''' The backslash escapes the last character, so the format prints one rounded decimal digit
    ''' followed by a literal 0. For example, 12.34 prints as "12.30" and 5 prints as "5.00".
    ''' </summary>
    Private sCostDoubleFormat As String = "####0.0\0"

    ''' <summary>
    ''' Any failure in here is logged and thrown again, so no object is made with the default or
    ''' partial settings that would give wrong charges.
    ''' </summary>
    Public Sub New(ByVal msLang As String, ByVal piGuard As Integer, Optional ByVal psDBType As String = "0", Optional ByVal pIsChinaVer As Boolean = False, Optional ByVal psCostDoubleFormat As String = "####0.0\0")
        ' The whole body is in one Try, so a failed query, a missing tax row or a bad conversion
        ' all end in the same Catch.
        Try
            ' Me is needed because the parameter has the same name as the field. Without Me the
            ' assignment would write the parameter back to itself, and the layout methods would
            ' keep the "tc" default.
            Me.msLang = msLang
            ' The integer argument goes into a String field, so the guard value is kept in its
            ' text form.
            miGuard = piGuard
            dbType = psDBType

            '--------------------------------------------Settings Setup--------------------------------------------
            Dim dt As DataTable = New Database("SELECT * FROM general_setting WHERE genSet_name = 'pay_rounding'").DataTable
            ' The rounding row is optional. With no match, iRounding keeps its default of 1
            ' instead of failing construction.
            If dt.Rows.Count > 0 Then
                ' Only the first matching row is read. Its value is converted implicitly to
                ' Integer, so text that is not a whole number throws here and ends in the Catch.
                iRounding = dt.Rows(0)("genSet_val")
            End If

            ' In LIKE, the underscore matches any single character, so every name made of "tax"
            ' plus one or more characters matches. The exact five names are then picked out of
            ' this table by the Select calls below.
            Dim dtTax As DataTable = New Database("SELECT * FROM general_setting WHERE genSet_name like 'tax_%'").DataTable
            ' One matching row is enough to enter this block. Each of the five names must then
            ' exist, or Select(...)(0) throws and the object is not created.
            If dtTax.Rows.Count > 0 Then
                ' DataTable.Select filters the rows already loaded in memory; it runs no new
                ' query. An empty match makes the (0) index throw. The value is converted with
                ' CInt, so a fractional value is rounded.
                iTax = CInt(dtTax.Select("genSet_name = 'tax_default'")(0)("genSet_val"))
                ' The stored fraction is multiplied by 100, formatted to one decimal and parsed
                ' back to a Double, so the field keeps that rounded figure. For example, 0.05
                ' gives "5.0" and then 5.0.
                iTaxRate = CDbl(Format((dtTax.Select("genSet_name = 'tax_rate'")(0)("genSet_val") * 100), "0.0"))
                ' The three tax names are copied as they are stored, one for each language the
                ' grids support, so callers can choose the name matching msLang.
                iTaxName_tc = dtTax.Select("genSet_name = 'tax_name_tc'")(0)("genSet_val")
                iTaxName_sc = dtTax.Select("genSet_name = 'tax_name_sc'")(0)("genSet_val")
                iTaxName_en = dtTax.Select("genSet_name = 'tax_name_en'")(0)("genSet_val")
            End If
            '------------------------------------------------------------------------------------------------------

            '--------------------------------------------Payment Setup--------------------------------------------
            isChinaVer = pIsChinaVer
            ' The caller's format is used only for the China version. Every other version gets the
            ' fixed default, whatever psCostDoubleFormat is.
            If pIsChinaVer = True Then
                sCostDoubleFormat = psCostDoubleFormat
            Else
                sCostDoubleFormat = "####0.0\0"
            End If
            '------------------------------------------------------------------------------------------------------
        Catch ex As Exception
            ' The exception is logged with an empty second argument before it leaves the
            ' constructor.
            ErrorLog.errLog(ex, "")
            ' A bare Throw passes on the same exception with its stack trace intact, so the caller
            ' sees where the settings load actually failed.
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Reset all the columns for payment datagridview
    ''' </summary>
    ''' <param name="pdgPayment">datagridview payment items</param>
    Public Sub AddPaymentColumns(ByVal pdgPayment As DataGridView)
        ' Each branch adds the same kinds of column in the same order: group, item id, the name in
        ' three languages, flags and order, type and herb cost setting in three languages, then
        ' day, cost, expiry, prepaid amount and default prepaid. Only the language order within
        ' each three-language set changes.
        Select Case msLang
            Case "tc"
                ' The "tc" branch and Case Else add 20 columns, against 19 for "sc" and "en". The
                ' extra column is payItem_eng_name, placed after the three name columns, so every
                ' later column sits one position further along in those two layouts.
                GridHelper.addColumn(pdgPayment, "收費類別", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "收費ID", "payItem_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' Only the item name in the current language gets width 150 and True as the sixth
                ' argument. Every other column here gets 0 and False.
                GridHelper.addColumn(pdgPayment, "收費項目", "payItem_name_tc", 150, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' The other-language name columns have blank headers but are still added, so their
                ' values stay in the grid under the same keys whichever language is shown.
                GridHelper.addColumn(pdgPayment, "", "payItem_name_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_name_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_eng_name", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "預設", "payItem_default", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "顯示", "payItem_display", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "次序", "payItem_order", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' The type and herb cost setting sets each start with the current language,
                ' followed by the other two in a fixed order.
                GridHelper.addColumn(pdgPayment, "收費方法", "payItem_type_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_type_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_type_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "藥費計費", "payItem_herb_cost_setting_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_herb_cost_setting_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_herb_cost_setting_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "日計天數", "payItem_herb_day", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "金額", "payItem_cost", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' Apart from payGrp_id, this is the only column whose key does not start with
                ' payItem_.
                GridHelper.addColumn(pdgPayment, "過期日期", "pack_expiry_dt", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "預繳金額", "payItem_prepaid_amt", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "預設預繳", "payItem_default_prepaid", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
            ' Simplified Chinese puts the _sc variant first in each three-language set, then _tc,
            ' then _en. It has no payItem_eng_name column.
            Case "sc"
                GridHelper.addColumn(pdgPayment, "收费类别", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "收费ID", "payItem_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' The simplified-Chinese name column is the one that gets width 150 and True,
                ' taking the place the _tc name column has in the traditional layout.
                GridHelper.addColumn(pdgPayment, "收费项目", "payItem_name_sc", 150, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_name_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_name_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "预设", "payItem_default", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "显示", "payItem_display", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "次序", "payItem_order", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "收费方法", "payItem_type_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_type_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_type_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "药费计费", "payItem_herb_cost_setting_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_herb_cost_setting_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_herb_cost_setting_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "日计天数", "payItem_herb_day", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "金额", "payItem_cost", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "过期日期", "pack_expiry_dt", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "预缴金额", "payItem_prepaid_amt", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "预设预缴", "payItem_default_prepaid", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
            ' English puts the _en variant first in each set, followed by _tc and _sc. Like "sc",
            ' it has 19 columns because payItem_eng_name is not added.
            Case "en"
                GridHelper.addColumn(pdgPayment, "Pay. Grp. ID", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Item ID", "payItem_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' The English name column gets width 150 and True. Both Chinese name columns
                ' follow with blank headers.
                GridHelper.addColumn(pdgPayment, "Item Name", "payItem_name_en", 150, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_name_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_name_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Default", "payItem_default", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Enable", "payItem_display", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Order", "payItem_order", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Method", "payItem_type_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_type_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_type_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Herb Cal.", "payItem_herb_cost_setting_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_herb_cost_setting_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_herb_cost_setting_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Day", "payItem_herb_day", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Amount", "payItem_cost", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Expiry Date", "pack_expiry_dt", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Prepaid Amt", "payItem_prepaid_amt", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "Default Prepaid", "payItem_default_prepaid", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
            ' An unmatched language code gets the "tc" column list exactly, including
            ' payItem_eng_name, so its layout has 20 columns.
            Case Else
                GridHelper.addColumn(pdgPayment, "收費類別", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "收費ID", "payItem_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' As in the "tc" branch, the traditional-Chinese name is the column with width 150
                ' and True.
                GridHelper.addColumn(pdgPayment, "收費項目", "payItem_name_tc", 150, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_name_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_name_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_eng_name", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "預設", "payItem_default", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "顯示", "payItem_display", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "次序", "payItem_order", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "收費方法", "payItem_type_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_type_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_type_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "藥費計費", "payItem_herb_cost_setting_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_herb_cost_setting_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "", "payItem_herb_cost_setting_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "日計天數", "payItem_herb_day", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "金額", "payItem_cost", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "過期日期", "pack_expiry_dt", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "預繳金額", "payItem_prepaid_amt", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgPayment, "預設預繳", "payItem_default_prepaid", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Reset all the columns for discount datagridview
    ''' </summary>
    ''' <param name="pdgDiscount">datagridview discount items</param>
    Public Sub AddDiscountColumns(ByVal pdgDiscount As DataGridView)
        ' Unlike the payment grid, every branch here adds the same 7 columns in the same
        ' positions: group, discount id, three names, formula and value. So each column has the
        ' same index in every language.
        Select Case msLang
            Case "tc"
                GridHelper.addColumn(pdgDiscount, "收費類別", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "優惠ID", "payDisct_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' The current-language discount name gets width 150 and True. The other six
                ' columns get 0 and False.
                GridHelper.addColumn(pdgDiscount, "優惠項目", "payDisct_name_tc", 150, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "", "payDisct_name_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "", "payDisct_name_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' The formula and value columns come last in every branch, after the three name
                ' columns.
                GridHelper.addColumn(pdgDiscount, "算式", "payDisct_formula", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "折扣", "payDisct_val", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
            ' The simplified-Chinese branch swaps only the order of the two Chinese name columns
            ' and the script of the first three headers. Its formula and value headers are the
            ' same characters as in the traditional branch.
            Case "sc"
                GridHelper.addColumn(pdgDiscount, "收费类别", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "优惠ID", "payDisct_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "优惠项目", "payDisct_name_sc", 150, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "", "payDisct_name_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "", "payDisct_name_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "算式", "payDisct_formula", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "折扣", "payDisct_val", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
            ' English puts payDisct_name_en in the third position and the two Chinese names after
            ' it, with blank headers.
            Case "en"
                GridHelper.addColumn(pdgDiscount, "Pay. Grp. ID", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "Disct ID", "payDisct_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "Item Name", "payDisct_name_en", 150, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "", "payDisct_name_tc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "", "payDisct_name_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "Formula", "payDisct_formula", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "Value", "payDisct_val", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
            ' Any language code other than "tc", "sc" or "en" gets the traditional-Chinese
            ' discount layout.
            Case Else
                GridHelper.addColumn(pdgDiscount, "收費類別", "payGrp_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "優惠ID", "payDisct_id", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                ' As in the "tc" branch, the traditional-Chinese discount name is the column with
                ' width 150 and True.
                GridHelper.addColumn(pdgDiscount, "優惠項目", "payDisct_name_tc", 150, 0, True, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "", "payDisct_name_sc", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "", "payDisct_name_en", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "算式", "payDisct_formula", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
                GridHelper.addColumn(pdgDiscount, "折扣", "payDisct_val", 0, 0, False, True, 0, Nothing, DataGridViewContentAlignment.MiddleLeft, Nothing)
        End Select
    End Sub

End Class
