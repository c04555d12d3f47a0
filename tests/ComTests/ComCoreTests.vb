''' <summary>
''' Checks COMDataMapper's cart mapping and COMDataSerializer directly, without the COM object or
''' the page. Work and Cart build a fresh fixture on every call, so a test can change one copy
''' without affecting another. The cart holds one article, two work positions of 3 and 0 work units,
''' and one text. Mapping the same cart with different flags shows which rules each setting
''' switches.
''' </summary>
Public Class ComCoreTests

    Private Shared Function Work(unit As String, amount As Decimal) As WorkPosition
        Return New WorkPosition With {
            .WorkNumber = "4711", .Designation = "Replace pads", .QualifierName = "front", .Remark = "left",
            .Quantity = New Quantity With {.Amount = amount, .Unit = unit},
            .SalesPrice = New Price With {.Amount = 12.5D, .Currency = "EUR"},
            .HourlyQuantity = New Quantity With {.Amount = 0.5D, .Unit = "Hour"},
            .HourlySalesPrice = New Price With {.Amount = 80D, .Currency = "EUR"},
            .Discount = 0D, .TaxRate = 0.19D, .TypeId = 1234, .WorkType = "Mechanics",
            .InclusiveWorks = New List(Of InclusiveWork) From {
                New InclusiveWork With {.Name = "Check", .WorkNumber = "12",
                                        .OriginalQuantity = New Quantity With {.Amount = 2D, .Unit = "WorkUnit"}}}}
    End Function

    Private Shared Function Cart() As ProcessContent
        Return New ProcessContent With {
            .ShowInclusiveTexts = True,
            .ArticlePositions = New List(Of ArticlePosition) From {
                New ArticlePosition With {.ArticleNumber = "ab-12.3ä", .Designation = "Pad <set>", .ManufacturerName = "ACME",
                    .SupplierId = "77", .TypeId = 5, .Discount = 0D, .TaxRate = 0.19D, .IsRemanufacturedPart = True,
                    .Quantity = New Quantity With {.Amount = 2.5D, .Unit = "pcs"},
                    .SalesPrice = New Price With {.Amount = 10D, .Currency = "EUR"},
                    .PurchasePrice = New Price With {.Amount = 7D, .Currency = "EUR"}}},
            .WorkPositions = New List(Of WorkPosition) From {Work("WorkUnit", 3D), Work("WorkUnit", 0D)},
            .TextPositions = New List(Of TextPosition) From {New TextPosition With {.Text = "Note"}}}
    End Function

    <Fact>
    Public Sub CartRulesForZeroValuesWorkUnitsAndPlainDescriptions()
        ' With these flags the zero-amount work is kept, unlike in the transfer in
        ' ComComponentTests.
        Dim export = New COMDataMapper().MapNCProcessContentToCOMCartContent(Cart(), True, True, False)
        Assert.Equal(2, export.PRODUCT_TYP_A.Length)
        ' For work units the amount is 3 times 100, and VK is the unit sales price 12.5 times 100
        ' rather than the hourly values.
        Assert.Equal(300, export.PRODUCT_TYP_A(0).AMOUNT)
        Assert.Equal(1250, export.PRODUCT_TYP_A(0).PRICES.VK)
        Assert.Equal(0, export.PRODUCT_TYP_A(1).AMOUNT)
        ' Designation, qualifier in brackets and remark form one line. The inclusive work follows,
        ' indented by five spaces and without its number.
        Assert.Equal({"Replace pads (front) left", "     Check"}, export.PRODUCT_TYP_A(0).DESC)
        Dim plain = Cart()
        ' With the remanufactured flag cleared, VAT_KEY becomes 2; without inclusive texts only
        ' the main line remains.
        plain.ArticlePositions(0).IsRemanufacturedPart = Nothing
        plain.ShowInclusiveTexts = False
        Dim second = New COMDataMapper().MapNCProcessContentToCOMCartContent(plain, True, False, False)
        Assert.Equal(2, second.PRODUCT_TYP_E(0).VAT_KEY)
        Assert.Equal({"Replace pads (front) left"}, second.PRODUCT_TYP_A(0).DESC)
    End Sub

    <Fact>
    Public Sub SerializerDeclaresIsoEncodingAndRefusesEmptyInput()
        Dim xml = New COMDataSerializer().Serialize(New COMParameters With {.KBA = "1"})
        ' The declaration shows the relabelled encoding, so the replacement in Serialize matched.
        Assert.StartsWith("<?xml version=""1.0"" encoding=""ISO-8859-1""?>", xml)
        Assert.Throws(Of InvalidOperationException)(Function() New COMDataSerializer().Deserialize(Of COMParameters)(""))
    End Sub
End Class
