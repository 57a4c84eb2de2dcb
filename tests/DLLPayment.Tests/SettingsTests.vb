''' <summary>
''' Checks that the clsPayment constructor reads pay_rounding and the tax settings from
''' general_setting, and how dRounding rounds in each mode. A tax_rate of 0.05 is held as the
''' percentage 5, and a default tax without its names makes construction throw. Mode 0 rounds to
''' whole units, taking halves away from zero, while having no pay_rounding row rounds to one
''' decimal, so 12.25 becomes 12.3. Passing True drops the fraction of 2.7 in whole mode but keeps
''' 2.7 in decimal mode, and a two-decimal format rounds 12.346 to 12.35.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub ConstructorReadsRoundingAndTax()
        Reset("pay_rounding", "0", "tax_default", "1", "tax_rate", "0.05", "tax_name_tc", "稅", "tax_name_sc", "税", "tax_name_en", "Tax")
        Dim pay As New clsPayment("tc", 0)
        Assert.Equal(1, pay.iTax)
        Assert.Equal(5.0, pay.iTaxRate)
        Assert.Equal("税", pay.iTaxName_sc)
        Assert.Equal(3.0, pay.dRounding(2.5))

        Reset("tax_default", "1", "tax_rate", "0.05")
        Assert.ThrowsAny(Of Exception)(Function() New clsPayment("tc", 0))
    End Sub

    <Fact>
    Public Sub RoundingFollowsItsMode()
        Reset("pay_rounding", "0")
        Dim payWhole As New clsPayment("tc", 0)
        Assert.Equal(-3.0, payWhole.dRounding(-2.5))
        Assert.Equal(2.0, payWhole.dRounding(2.7, True))

        Reset()
        Dim payDecimal As New clsPayment("tc", 0)
        Assert.Equal(0.0, payDecimal.iTaxRate)
        Assert.Equal(12.3, payDecimal.dRounding(12.25))
        Assert.Equal(2.7, payDecimal.dRounding(2.7, True))

        Dim payChina As New clsPayment("tc", 0, "0", True, "####0.00")
        Assert.Equal(12.35, payChina.dRounding(12.346, True))
    End Sub
End Class
