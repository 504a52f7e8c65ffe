Imports InitModule
Imports Xunit

''' <summary>
''' Each test starts from the same receipt rows, so the yearly average for store K1 and product P1
''' in 2024 can be worked out by hand and compared.
''' </summary>
Public Class AvgPriceTests
    Public Sub New()
        Db.Exec("DELETE FROM product; DELETE FROM receipt")
        ' P1 gets costing method 1, the yearly average. P2 gets method 2, which the tests expect
        ' to always average to 0.
        Db.Exec("INSERT INTO product VALUES (@p0, @p1), (@p2, @p3)", "P1", 1, "P2", 2)
        ' The columns are store, product, date, quantity and amount. Only the 2024-01-01 row (10,
        ' 100) and the 2024-03-15 row (30, 500) fall inside K1/P1 from 1 January up to 15 March.
        ' The others are outside that range: one is in the prior year, one is a day late, one is
        ' another store and one is another product.
        Dim rows As Object()() = {New Object() {"K1", "P1", New Date(2023, 12, 31), 10, 1000000}, New Object() {"K1", "P1", New Date(2024, 1, 1), 10, 100},
                                  New Object() {"K1", "P1", New Date(2024, 3, 15), 30, 500}, New Object() {"K1", "P1", New Date(2024, 3, 16), 100, 99999},
                                  New Object() {"K2", "P1", New Date(2024, 2, 1), 1, 77777}, New Object() {"K1", "P2", New Date(2024, 2, 1), 1, 5}}
        For Each row As Object() In rows
            Db.Exec("INSERT INTO receipt VALUES (@p0, @p1, @p2, @p3, @p4)", row)
        Next
    End Sub

    <Fact>
    Public Sub AveragesTheYearsReceiptsUpToTheDate()
        ' The average is (100 + 500) / (10 + 30) = 15. The 10:30 time on the date still lets the
        ' 15 March receipt count.
        Assert.Equal(15, mGetAvgPrice("K1", "P1", New Date(2024, 3, 15, 10, 30, 0)))
    End Sub

    <Fact>
    Public Sub GivesZeroWithoutStoreProductReceiptsOrYearlyCosting()
        ' The store here is a blank string.
        Assert.Equal(0, mGetAvgPrice(" ", "P1", New Date(2024, 3, 15)))
        ' P9 is not in the product table.
        Assert.Equal(0, mGetAvgPrice("K1", "P9", New Date(2024, 3, 15)))
        ' P2 has receipts, but its costing method is 2, so the expected result is 0.
        Assert.Equal(0, mGetAvgPrice("K1", "P2", New Date(2024, 3, 15)))
        ' K3 has no receipts at all.
        Assert.Equal(0, mGetAvgPrice("K3", "P1", New Date(2024, 3, 15)))
    End Sub
End Class
