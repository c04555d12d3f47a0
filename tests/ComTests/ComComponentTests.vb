''' <summary>
''' The COM component's jobs, called as the workshop program calls it; the page is played through
''' the browser stand-in, whose script calls are written to standard output.
''' </summary>
Public Class ComComponentTests
    ''' <summary>
    ''' Shared, so every test instance reuses one server; requests build their URLs from
    ''' CatalogueServer.Address.
    ''' </summary>
    Private Shared ReadOnly Server As CatalogueServer = CatalogueServer.Instance
    ''' <summary>
    ''' Each handled event is appended as text in the order it is raised, and tests compare whole
    ''' sequences, so an extra or reordered event fails them. xUnit makes a new instance per test,
    ''' so this list and the COM object start fresh.
    ''' </summary>
    Private ReadOnly Events As New List(Of String)
    Private WithEvents Catalogue As New TelleVioCatalogueCOMInterface()

    Private Sub OnStatus(status As Short) Handles Catalogue.MsgStatus
        Events.Add("MsgStatus " & status)
    End Sub

    ''' <summary>
    ''' The parameters are ByRef to match the event's signature. A Nothing sArg concatenates as
    ''' empty, which is why it is logged with a trailing space.
    ''' </summary>
    Private Sub OnString(ByRef lComm As Integer, ByRef sArg As String) Handles Catalogue.MsgString
        Events.Add("MsgString " & lComm & " " & sArg)
    End Sub

    Private Sub OnCart(content As String) Handles Catalogue.CartContent
        Events.Add("CartContent " & content)
    End Sub

    Private Sub OnStarted() Handles Catalogue.ApplicationStarted
        Events.Add("ApplicationStarted")
    End Sub

    Private Sub OnClosed() Handles Catalogue.ApplicationClosed
        Events.Add("ApplicationClosed")
    End Sub

    ''' <summary>
    ''' GetField returns Nothing for an unknown name, so a renamed private field shows up here as a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Function Field(owner As Object, name As String) As Object
        Return owner.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
    End Function

    Private Function MainForm() As COMMainForm
        ' Reaches the catalogue window through two private fields: the COM object's _newCatManager
        ' and then its _mainForm.
        Return CType(Field(Field(Catalogue, "_newCatManager"), "_mainForm"), COMMainForm)
    End Function

    Private Function Page() As WebView
        Return DesktopProgramTests.ViewOf(MainForm())
    End Function

    ''' <summary>What the page received from the desktop while the action ran.</summary>
    Private Shared Function PageCalls(action As Action) As String
        Dim output As New StringWriter()
        Dim console = System.Console.Out
        System.Console.SetOut(output)
        Try
            action()
        Finally
            ' Restored in Finally so a throwing action does not leave later tests writing into
            ' this buffer.
            System.Console.SetOut(console)
        End Try
        ' Splitting on both LF and CR with empty entries removed copes with CRLF. Only postMessage
        ' lines are kept and rejoined with LF, so callers split on vbLf and get an empty string
        ' when nothing was sent.
        Return String.Join(vbLf, output.ToString().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Where(Function(x) x.StartsWith("window.postMessage")))
    End Function

    Private Sub Post(route As String, Optional json As String = Nothing)
        ' Without JSON the request carries no body; otherwise the text is sent as UTF-8 bytes.
        Page().SendRequest(CatalogueServer.Address & "dms-api/" & route, "POST", If(json Is Nothing, Nothing, Encoding.UTF8.GetBytes(json)))
    End Sub

    Private Sub CartOperationFinished()
        ' Reports the page's pending cart operation as finished, which releases any call held
        ' behind it. With nothing held, nothing is sent.
        Post("SynchronousActionFinished", "{""synchronizationKey"":""CartRelatedOperation""}")
    End Sub

    ''' <summary>What the page received for a call made once the previous cart operation finished.</summary>
    Private Function AfterCartOperation(action As Action) As String
        ' Finishing the previous operation inside the capture lets the action's own call go out at
        ' once, so each result holds just that call.
        Return PageCalls(Sub()
                             CartOperationFinished()
                             action()
                         End Sub)
    End Function

    ''' <summary>
    ''' The page counts as ready only after StoreInstantiated. Clearing afterwards drops the
    ''' resulting ApplicationStarted and status 101, so each test sees only its own events.
    ''' </summary>
    Private Sub StartAndBeReady()
        Catalogue.StartApplication()
        Post("StoreInstantiated")
        Events.Clear()
    End Sub

    <Fact>
    Public Sub StartAndCloseRaiseTheirEventsAndStatuses()
        Catalogue.StartApplication()
        Assert.True(MainForm().Visible)
        ' Starting shows the window but raises nothing until the page reports itself ready.
        Assert.Empty(Events)
        Post("StoreInstantiated")
        Assert.Equal({"ApplicationStarted", "MsgStatus 101"}, Events)

        Catalogue.CloseApplication()
        Assert.False(MainForm().Visible)
        Catalogue.StartApplication()
        ' Closing from the form hides it instead of disposing it, so the same form can be started
        ' again.
        MainForm().Close()
        Assert.False(MainForm().IsDisposed)
        Catalogue.StartApplication()
        ' Stopping raises the same ApplicationClosed and status 100 as closing, followed by status
        ' 102.
        Catalogue.StopKatalog()
        ' the page, still loaded, does not report itself ready again: each later start is announced
        Assert.Equal({"ApplicationStarted", "MsgStatus 101", "ApplicationClosed", "MsgStatus 100", "ApplicationStarted", "MsgStatus 101",
                      "ApplicationClosed", "MsgStatus 100", "ApplicationStarted", "MsgStatus 101", "ApplicationClosed", "MsgStatus 100", "MsgStatus 102"}, Events)

        ' the workshop program's exit is not held up by the hidden window
        Catalogue.StartApplication()
        Dim ending As New System.ComponentModel.CancelEventArgs()
        Application.Exit(ending)
        ' Cancel staying False means no form vetoed the exit. This time the form ends up disposed,
        ' not merely hidden.
        Assert.False(ending.Cancel)
        Assert.True(MainForm().IsDisposed)
    End Sub

    <Fact>
    Public Sub VehicleIdentificationReachesThePage()
        StartAndBeReady()
        Dim calls As New List(Of String)
        ' The first call goes out at once; each later one is made after the previous cart
        ' operation is finished.
        calls.Add(PageCalls(Sub() Catalogue.SendCommand(4, 1234)))
        calls.Add(AfterCartOperation(Sub() Catalogue.SendString(5, "ab12x")))
        calls.Add(AfterCartOperation(Sub() Catalogue.SetNtypNr(42)))
        calls.Add(AfterCartOperation(Sub() Catalogue.SendCommand(2, 7)))
        calls.Add(AfterCartOperation(Sub() Catalogue.SetNatcode(55)))
        calls.Add(AfterCartOperation(Sub() Catalogue.SendString(3, "0603-123")))
        ' Command 4 with 1234 becomes the text 001234. String 5 ab12x is upper-cased to AB12X.
        ' SetNtypNr(42) gives typeId 1000000042, not a passenger vehicle, while command 2 with 7
        ' gives typeId 7 as a passenger vehicle. The Natcode and KBA pass through as text.
        Assert.Equal({"window.postMessage({""messageType"":""setCountrySpecificNumber"",""messageData"":""001234"",""messageSource"":""DmsCom""}, *)",
                      "window.postMessage({""messageType"":""setCountrySpecificNumber"",""messageData"":""AB12X"",""messageSource"":""DmsCom""}, *)",
                      "window.postMessage({""messageType"":""setType"",""messageData"":{""typeId"":1000000042,""isPassengerVehicle"":false},""messageSource"":""DmsCom""}, *)",
                      "window.postMessage({""messageType"":""setType"",""messageData"":{""typeId"":7,""isPassengerVehicle"":true},""messageSource"":""DmsCom""}, *)",
                      "window.postMessage({""messageType"":""setCountrySpecificNumber"",""messageData"":""55"",""messageSource"":""DmsCom""}, *)",
                      "window.postMessage({""messageType"":""setCountrySpecificNumber"",""messageData"":""0603-123"",""messageSource"":""DmsCom""}, *)"}, calls)
        ' Only four of the six calls are reported back with status 103.
        Assert.Equal({"MsgStatus 103", "MsgStatus 103", "MsgStatus 103", "MsgStatus 103"}, Events)
    End Sub

    <Fact>
    Public Sub CallsWaitForThePageAndCartOperationsForEachOther()
        Dim early = PageCalls(Sub()
                                  ' Made before any start or page readiness, so they are held back
                                  ' and nothing is captured.
                                  Catalogue.SetKBA("0603-123")
                                  Catalogue.SetButtonVisibility(False)
                                  Catalogue.StartKatalogKTypNr("4711")
                              End Sub)
        Assert.Equal("", early)
        ' Readiness releases three calls: the initial route first, then the button visibility,
        ' then the KBA as a country-specific number.
        Dim ready = PageCalls(Sub() Post("StoreInstantiated")).Split(CChar(vbLf))
        Assert.Equal(3, ready.Length)
        Assert.Contains("setComInitialRoute", ready(0))
        Assert.Contains("""setTakeOverButtonVisibility"",""messageData"":false", ready(1))
        Assert.Contains("""setCountrySpecificNumber"",""messageData"":""0603-123""", ready(2))
        ' The KType vehicle waits behind a cart operation and goes out on its finish. A second
        ' finish has nothing left to send.
        Assert.Contains("""typeId"":4711,""isPassengerVehicle"":true", PageCalls(AddressOf CartOperationFinished))
        Assert.Equal("", PageCalls(AddressOf CartOperationFinished))
    End Sub

    <Fact>
    Public Sub InterfaceDataCreatesOrActivatesTheCart()
        StartAndBeReady()
        Dim xml = "<COMParameters xmlns=""www.rennodor.de""><Kunde>Jane</Kunde><KBA>0603-123</KBA><KTypNr>4711</KTypNr><Natcode>123</Natcode><KW>85</KW></COMParameters>"
        ' Plain interface data first creates a cart; the data itself follows only once that
        ' operation finishes.
        Assert.Contains("""messageType"":""createCart""", PageCalls(Sub() Catalogue.SetInterfaceData(xml)))
        Dim data = PageCalls(AddressOf CartOperationFinished)
        Assert.Contains("""messageType"":""setInterfaceData""", data)
        Assert.Contains("""customerDisplayName"":""Jane""", data)
        ' Each value present in the XML is sent with its Specified flag true: KTypNr 4711 as
        ' vehicleTypeId, Natcode 123 as text, KW 85 as vehicleKW.
        Assert.Contains("""vehicleTypeId"":4711,""vehicleTypeSpecified"":true,""vehicleATNatcode"":""123"",""vehicleATNatcodeSpecified"":true", data)
        Assert.Contains("""vehicleKBANr"":""0603-123"",""vehicleKW"":85,""vehicleKWSpecified"":true", data)
        ' the horsepower was not sent: its Specified flag leaves it out
        Assert.DoesNotContain("""vehicleHP"":", data)

        ' Ends the setInterfaceData operation so the next call is not held back.
        CartOperationFinished()
        ' With an ExternalCartId, cart creation and interface data travel together in one
        ' createOrActivateCart message.
        Dim extended = PageCalls(Sub() Catalogue.SetInterfaceData(xml.Replace("</COMParameters>", "<ExtendedParameters><ExternalCartId>dms-77</ExternalCartId></ExtendedParameters></COMParameters>")))
        Assert.Contains("""messageType"":""createOrActivateCart"",""messageData"":{""externalCartId"":""dms-77"",""interfaceData"":{", extended)
        Assert.DoesNotContain("createCart", extended)
    End Sub

    <Fact>
    Public Sub TakeOverButtonTextAndVisibility()
        StartAndBeReady()
        Dim calls = PageCalls(Sub()
                                  ' Commands 0 and 1 switch the take-over button off and on, and
                                  ' string 1 sets its text, just like the dedicated setters. None
                                  ' of these raise events.
                                  Catalogue.SendCommand(0, 0)
                                  Catalogue.SendCommand(1, 0)
                                  Catalogue.SendString(1, "Übernehmen")
                                  Catalogue.SetButtonText("Take over")
                                  Catalogue.SetButtonVisibility(False)
                              End Sub).Split(CChar(vbLf))
        ' Takes each messageData value up to the first comma, so string values keep their JSON
        ' quotes.
        Assert.Equal({"false", "true", """Übernehmen""", """Take over""", "false"}, calls.Select(Function(x) x.Split({"""messageData"":"}, StringSplitOptions.None)(1).Split(","c)(0)))
        Assert.Empty(Events)
    End Sub

    <Fact>
    Public Sub WorkshopValuesComeFromThePagesSettings()
        StartAndBeReady()
        ' Before the page loads the workshop settings, the rate is 0 and KindOfWork is an EXPORT
        ' root with no children.
        Assert.Equal(0, Catalogue.LabourValuesPerHour())
        Dim empty = XDocument.Parse(Catalogue.KindOfWork()).Root
        Assert.Equal("EXPORT", empty.Name.LocalName)
        Assert.Empty(empty.Elements())

        ' Once the page fetches the settings, the values below appear. UnitAWCnt and Mwst return
        ' the same as LabourValuesPerHour and TaxValue.
        Page().SendRequest(CatalogueServer.Address & "api/WorkshopSettings.json", "GET", Nothing)
        Assert.Equal(1200, Catalogue.LabourValuesPerHour())
        Assert.Equal(1200, Catalogue.UnitAWCnt())
        Assert.Equal(1900, Catalogue.TaxValue())
        Assert.Equal(1900, Catalogue.Mwst())
        Dim labours = XDocument.Parse(Catalogue.KindOfWork()).Root.Elements("LABOUR").Select(Function(x) x.Element("PRICE_INDEX").Value & " " & x.Element("PRICES").Element("VK").Value & " " & x.Element("PRICES").Element("CURRENCY").Value)
        ' There is one LABOUR per kind of work, in order; the last one has an empty price index.
        Assert.Equal({"E 9550 EUR", "M 8500 EUR", "C 9000 EUR", " 9900 EUR"}, labours)
        Assert.Equal(Catalogue.KindOfWork(), Catalogue.AWIdx())
    End Sub

    <Fact>
    Public Sub TheCartComesBackAsCartContentAndMessage105()
        Dim settings As New InterfaceSettingsManager(DesktopProgramTests.Preferences(), AESEncryptionProviderFactory.GetAESEncryptionProvider())
        ' Zero values are not transferred and work numbers are added to descriptions, which is why
        ' the zero work is dropped and the line reads 11 Replace.
        settings.SaveInterfaceSettings(New InterfaceSettingsModel With {
            .ComSettings = New ComSettings With {.TransferZeroValues = False, .AddNumbersToWorkDescriptionsForCartTransfer = True},
            .VKAT500Settings = New VKAT500Settings With {.VCAT500Directory = Path.GetTempPath()}})
        StartAndBeReady()
        Post("TransferCart", "{""showInclusiveTexts"":true,""articlePositions"":[{""articleNumber"":""ab-12.3ä"",""designation"":""Pad <set>"",""quantity"":{""amount"":2.5,""unit"":""St""},""salesPrice"":{""amount"":45.5,""currency"":""EUR""},""purchasePrice"":{""amount"":7},""discount"":0,""taxRate"":0.19,""isRemanufacturedPart"":true}]," &
                             """workPositions"":[{""workNumber"":""11"",""designation"":""Replace"",""quantity"":{""amount"":3,""unit"":""WorkUnit""},""hourlyQuantity"":{""amount"":0.25},""hourlySalesPrice"":{""amount"":80,""currency"":""EUR""},""discount"":0,""taxRate"":0.19,""typeId"":1,""workType"":""Mechanics""," &
                             """inclusiveWorks"":[{""name"":""Check"",""workNumber"":""12"",""originalQuantity"":{""amount"":2,""unit"":""WorkUnit""}}]}," &
                             "{""designation"":""Zero"",""quantity"":{""amount"":0,""unit"":""WorkUnit""},""discount"":0,""taxRate"":0.19,""typeId"":1}],""textPositions"":[{""text"":""Note""}]}")
        ' A transfer raises exactly two events: CartContent, then MsgString 105 carrying the same
        ' XML.
        Assert.Equal(2, Events.Count)
        Dim cart = XDocument.Parse(Events(0).Substring("CartContent ".Length))
        Dim article = cart.Root.Element("PRODUCT_TYP_E")
        ' ab-12.3ä loses its dash and dot and is upper-cased with ä as A, giving AB123A. Amounts
        ' 2.5, 45.5 and 7 become 250, 4550 and 700. VAT_KEY is 0 for the remanufactured part. The
        ' brackets remain escaped after parsing, so the designation was escaped twice.
        Assert.Equal({"AB123A", "250", "0", "4550", "700", "Pad &lt;set&gt;"},
                     {article.Element("ARTNR").Value, article.Element("AMOUNT").Value, article.Element("VAT_KEY").Value,
                      article.Element("PRICES").Element("VK").Value, article.Element("PRICES").Element("EK").Value, article.Element("DESC").Element("LINE").Value})
        ' the zero-quantity work is dropped, the other goes out in hours with its inclusive work
        Dim work = cart.Root.Elements("PRODUCT_TYP_A").Single()
        Assert.Equal({"11 Replace", "12 - Check - 2 WorkUnit"}, work.Element("DESC").Elements("LINE").Select(Function(x) x.Value))
        ' Amount 25 and VK 8000 come from the hourly values 0.25 and 80, each multiplied by 100.
        ' Mechanics maps to price index M.
        Assert.Equal({"25", "8000", "M"}, {work.Element("AMOUNT").Value, work.Element("PRICES").Element("VK").Value, work.Element("PRICE_INDEX").Value})
        Assert.Equal("Note", cart.Root.Element("PRODUCT_TYP_T").Element("DESC").Element("LINE").Value)
        Assert.Equal("MsgString 105 " & Events(0).Substring("CartContent ".Length), Events(1))
    End Sub

    <Fact>
    Public Sub MessagesAreRelayed()
        ' No start is needed: these calls are relayed straight to the events.
        Catalogue.SendMsg(7)
        Catalogue.SendStringToClient(1, "hello")
        ' Both strings arrive as message 105 whatever the first argument, and Nothing comes
        ' through as empty. MsgClose raises none of the recorded events.
        Catalogue.SendStringToClient(1, Nothing)
        Catalogue.clsCentroMin_MsgClose("bye")
        Assert.Equal({"MsgStatus 7", "MsgString 105 hello", "MsgString 105 "}, Events)
    End Sub
End Class
