' Shows the payment lines, discount lines and totals of one registration, the way a payment
' screen loads them through DLL_Payment.clsPayment.
' Usage: PaymentExample.exe <registration id> [tc|sc|en]
Module Program

    ''' <summary>
    ''' Optional arguments are read by position: the first is the registration id and the second the
    ''' language code. When either is missing it falls back to "R0001" and "tc", so running the
    ''' program with only "R0042" shows R0042 in traditional Chinese.
    ''' </summary>
    <STAThread>
    Sub Main(ByVal psArgs() As String)
        Dim sRegID As String = If(psArgs.Length > 0, psArgs(0), "R0001")
        Dim sLang As String = If(psArgs.Length > 1, psArgs(1), "tc")
        Application.EnableVisualStyles()

        ' This one instance does all the loads below and the totals, and it also supplies the tax
        ' rate and tax names used in the captions.
        Dim pay As New DLL_Payment.clsPayment(sLang, 0)

        Dim grdPayDtl As New DataGridView With {.Dock = DockStyle.Top, .Height = 150, .ReadOnly = True, .AllowUserToAddRows = False}
        Dim grdDisct As New DataGridView With {.Dock = DockStyle.Top, .Height = 100, .ReadOnly = True, .AllowUserToAddRows = False}

        pay.AddPaymentDtlColumns(grdPayDtl, False)
        ' The grid binds to the DefaultView of the loaded table, and calAmt receives that same
        ' view, so the totals come from the rows the grid shows.
        Dim dvPayDtl As DataView = pay.RefreshPatPaymentDtl(sRegID, False).DataTable.DefaultView
        grdPayDtl.DataSource = dvPayDtl

        pay.AddDiscountDtlColumns(grdDisct)
        grdDisct.AutoGenerateColumns = False   ' AddDiscountDtlColumns leaves it on
        Dim dvDisct As DataView = pay.RefreshPatDisctDtl(sRegID).DataTable.DefaultView
        grdDisct.DataSource = dvDisct

        ' Captions in the chosen language; the tax one carries the rate from general_setting.
        Dim sCaptions() As String
        ' Any code other than "en" or "sc", an unknown one included, gets the traditional Chinese
        ' captions.
        Select Case sLang
            Case "en" : sCaptions = {"Sub-total", "Before tax", pay.iTaxName_en, "Voucher", "Amount due"}
            Case "sc" : sCaptions = {"小计", "税前金额", pay.iTaxName_sc, "医疗券", "应付金额"}
            Case Else : sCaptions = {"小計", "稅前金額", pay.iTaxName_tc, "醫療券", "應付金額"}
        End Select
        ' Only the tax caption gets the rate. With iTaxRate 5 and "en", the caption becomes
        ' iTaxName_en followed by " (5%)".
        sCaptions(2) &= String.Format(" ({0}%)", pay.iTaxRate)

        Dim lblSubtotal As New Label, lblBeforeTax As New Label, lblTax As New Label, lblVoucher As New Label, lblDue As New Label
        Dim pnlTotals As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
        Dim lblValues() As Label = {lblSubtotal, lblBeforeTax, lblTax, lblVoucher, lblDue}
        ' Index i pairs caption i with value label i, in columns 0 and 1 of row i. The two arrays
        ' must keep the same order.
        For i As Integer = 0 To lblValues.Length - 1
            lblValues(i).AutoSize = True
            pnlTotals.Controls.Add(New Label With {.Text = sCaptions(i), .AutoSize = True, .ForeColor = Color.DimGray}, 0, i)
            pnlTotals.Controls.Add(lblValues(i), 1, i)
        Next
        lblDue.Font = New Font(lblDue.Font, FontStyle.Bold)

        ' Totals are worked out once, after both views are loaded and bound. The five value labels
        ' go in the same order as their captions.
        pay.calAmt(pay.RefreshPayment().DataTable, dvPayDtl, dvDisct, Nothing, Nothing, Nothing, pay.iTaxRate,
                   lblSubtotal, lblBeforeTax, Nothing, lblTax, lblVoucher, lblDue, False)

        Dim frmPayment As New Form With {.Text = "DLL_Payment - " & sRegID & " (" & sLang & ")", .Width = 720, .Height = 460}
        frmPayment.Controls.Add(pnlTotals)   ' Fill first, then the Top-docked grids above it
        frmPayment.Controls.Add(grdDisct)
        frmPayment.Controls.Add(grdPayDtl)
        ' The call blocks until the form is closed.
        Application.Run(frmPayment)
    End Sub

End Module
