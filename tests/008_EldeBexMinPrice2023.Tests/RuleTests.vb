''' <summary>The reverse calculation's rules for the three ways the planned price is read.</summary>
Public Class RuleTests
    ''' <summary>
    ''' The dialog handler is set up before ButtonConstInfo is clicked, so it is in place when the
    ''' dialog appears and can enter the price, choose the option and press OK.
    ''' </summary>
    Private Shared Sub Info(f As FormHead, price As String, optName As String)
        WhenShown(Of DialogInfo)(Sub(d)
                                     Ctl(Of TextBox)(d, "txtPrice").Text = price
                                     Ctl(Of RadioButton)(d, optName).Checked = True
                                     Click(d, "cmdOK")
                                 End Sub)
        Click(f, "ButtonConstInfo")
    End Sub

    <Fact>
    Public Sub DirectCostOnlyTakesThePriceAsTheDirectCost()
        Dim f As FormHead = Start()
        Try
            Info(f, "5000000", "_optMethod_0")
            ExpMain(f)
            ' 5,000,000 × 21% = 1,050,000; 純工事費 6,050,000 is above 6,000,000: 200 × 6,050,000^-0.1 = 41.96%,
            ' 6,050,000 × 41.96% = 2,538,580 → 2,538,000.
            Assert.Equal(5000000D, LineTotal(f, "1000"))
            Assert.Equal(1050000D, LineTotal(f, "1001"))
            Assert.Equal(2538000D, LineTotal(f, "2001"))
        Finally
            ' Finish runs in Finally, so the main form is closed and cleared even when an
            ' assertion fails, and the next test starts fresh.
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub TaxIncludedPriceIsMatchedOnTheTaxIncludedTotal()
        Dim f As FormHead = Start()
        Try
            Info(f, "11000000", "_optMethod_2")
            ExpMain(f)
            ' The same job as 10,000,000 without tax: the tax-included total stays within 11,000,000.
            Assert.Equal(4774554D, LineTotal(f, "1000"))
            ' 10,999,509 is 491 below the 11,000,000 entered.
            Assert.Equal(10999509D, LineTotal(f, "5000"))
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub NonNumericPriceIsRefused()
        Dim f As FormHead = Start()
        Try
            ' said stays Nothing until the dialog handler runs; if the dialog never appears, the
            ' later ToArray throws instead of failing the assertion.
            Dim said As List(Of String) = Nothing
            WhenShown(Of DialogInfo)(Sub(d)
                                         ' The answer is set before OK so the refusal message for
                                         ' "abc" is answered and recorded; Cancel then closes the
                                         ' dialog.
                                         said = Answer(DialogResult.OK)
                                         Ctl(Of TextBox)(d, "txtPrice").Text = "abc"
                                         Click(d, "cmdOK")
                                         Click(d, "cmdCancel")
                                     End Sub)
            Click(f, "ButtonConstInfo")
            Assert.Equal({"予定価格を再設定してください"}, said.ToArray())
            ' The label gains no 円 amount because the refused entry sets no price.
            Assert.DoesNotContain("円", f.LabelConstInfo.Text)
        Finally
            Finish(f)
        End Try
    End Sub
End Class
