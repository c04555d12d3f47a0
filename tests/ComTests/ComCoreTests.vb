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
    Public Sub KindsOfWorksBecomeLabourXmlInHundredths()
        Dim settings As New List(Of KindOfWorkSettings) From {
            New KindOfWorkSettings With {.KindOfWork = "Electronics", .Price = 85.5D, .Currency = "EUR"},
            New KindOfWorkSettings With {.KindOfWork = "Paint", .Price = 1D, .Currency = "EUR"}}
        Dim xml = New COMDataSerializer().Serialize(New COMDataMapper().MapKindOfWorksSettings(settings))
        Dim doc = XDocument.Parse(xml)
        Dim labours = doc.Root.Elements("LABOUR").ToList()
        Assert.Equal("EXPORT", doc.Root.Name.LocalName)
        Assert.Equal(2, labours.Count)
        Assert.Equal("E", labours(0).Element("PRICE_INDEX").Value)
        Assert.Equal("8550", labours(0).Element("PRICES").Element("VK").Value)
        Assert.Equal("", labours(1).Element("PRICE_INDEX").Value)
    End Sub

    <Fact>
    Public Sub CartBecomesCartXml()
        Dim export = New COMDataMapper().MapNCProcessContentToCOMCartContent(Cart(), False, False, True)
        Dim doc = XDocument.Parse(New COMDataSerializer().Serialize(export))
        Dim article = doc.Root.Element("PRODUCT_TYP_E")
        Assert.Equal("AB123A", article.Element("ARTNR").Value)
        Assert.Equal("250", article.Element("AMOUNT").Value)
        Assert.Equal("0", article.Element("VAT_KEY").Value)
        Assert.Equal("700", article.Element("PRICES").Element("EK").Value)
        Assert.Equal("Pad &lt;set&gt;", article.Element("DESC").Element("LINE").Value)
        ' the zero-quantity work is dropped, the other goes out in hours
        Dim works = doc.Root.Elements("PRODUCT_TYP_A").ToList()
        Assert.Single(works)
        Assert.Equal("50", works(0).Element("AMOUNT").Value)
        Assert.Equal("8000", works(0).Element("PRICES").Element("VK").Value)
        Assert.Equal("M", works(0).Element("PRICE_INDEX").Value)
        Dim lines = works(0).Element("DESC").Elements("LINE").Select(Function(x) x.Value).ToList()
        Assert.Equal({"4711 Replace pads (front) left", "12 - Check - 2 WorkUnit"}, lines)
        Assert.Equal("Note", doc.Root.Element("PRODUCT_TYP_T").Element("DESC").Element("LINE").Value)
    End Sub

    <Fact>
    Public Sub CartRulesForZeroValuesWorkUnitsAndPlainDescriptions()
        Dim export = New COMDataMapper().MapNCProcessContentToCOMCartContent(Cart(), True, True, False)
        Assert.Equal(2, export.PRODUCT_TYP_A.Length)
        Assert.Equal(300, export.PRODUCT_TYP_A(0).AMOUNT)
        Assert.Equal(1250, export.PRODUCT_TYP_A(0).PRICES.VK)
        Assert.Equal(0, export.PRODUCT_TYP_A(1).AMOUNT)
        Assert.Equal({"Replace pads (front) left", "     Check"}, export.PRODUCT_TYP_A(0).DESC)
        Dim plain = Cart()
        plain.ArticlePositions(0).IsRemanufacturedPart = Nothing
        plain.ShowInclusiveTexts = False
        Dim second = New COMDataMapper().MapNCProcessContentToCOMCartContent(plain, True, False, False)
        Assert.Equal(2, second.PRODUCT_TYP_E(0).VAT_KEY)
        Assert.Equal({"Replace pads (front) left"}, second.PRODUCT_TYP_A(0).DESC)
    End Sub

    <Fact>
    Public Sub ComParametersXmlCarriesNumbersAndExtendedParameters()
        Dim xml = "<?xml version=""1.0""?><COMParameters xmlns=""www.rennodor.de"">" &
                  "<KBA>0603-123</KBA><KTypNr>4711</KTypNr><Natcode>123</Natcode><CHTyp>ab</CHTyp>" &
                  "<KW>85</KW><Kunde>Jane</Kunde>" &
                  "<ExtendedParameters><ExternalCartId>cart-9</ExternalCartId></ExtendedParameters></COMParameters>"
        Dim parameters = New COMDataSerializer().Deserialize(Of COMParameters)(xml)
        Dim data = New COMDataMapper().MapCOMParametersToInterfaceInfo(parameters)
        Assert.Equal(4711, data.vehicleTypeId)
        Assert.True(data.vehicleTypeSpecified)
        Assert.Equal("123", data.vehicleATNatcode)
        Assert.True(data.vehicleATNatcodeSpecified)
        Assert.Equal(85, data.vehicleKW)
        Assert.False(data.vehicleHPSpecified)
        Assert.Equal("0603-123", data.vehicleKBANr)
        Assert.Equal("Jane", data.customerDisplayName)
        Assert.Equal("cart-9", New COMDataMapper().MapComTExtendedParametersToExtendedParameters(parameters.ExtendedParameters).externalCartId)
    End Sub

    <Fact>
    Public Sub ZielReadsBackAsCancelOrBack()
        Dim parameters As New COMParameters
        Assert.Equal("Back", parameters.Ziel)
        parameters.Ziel = "cancel"
        Assert.Equal("Cancel", parameters.Ziel)
        parameters.Ziel = "Invoice"
        Assert.Equal("Back", parameters.Ziel)
    End Sub

    <Fact>
    Public Sub SerializerDeclaresIsoEncodingAndRefusesEmptyInput()
        Dim xml = New COMDataSerializer().Serialize(New COMParameters With {.KBA = "1"})
        Assert.StartsWith("<?xml version=""1.0"" encoding=""ISO-8859-1""?>", xml)
        Assert.Throws(Of InvalidOperationException)(Function() New COMDataSerializer().Deserialize(Of COMParameters)(""))
    End Sub
End Class
