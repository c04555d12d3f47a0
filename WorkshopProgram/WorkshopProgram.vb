''' <summary>
''' Plays the workshop program's part: creates the catalogue's COM class as CreateObject would,
''' handles its events, hands over interface data and a vehicle and starts the catalogue. Closing
''' the catalogue window ends it.
''' </summary>
Module WorkshopProgram
    Private WithEvents Catalogue As TelleVio.Desktop.Com.TelleVioCatalogueCOMInterface

    Sub Main()
        Catalogue = CType(CreateObject("TelleVio.Desktop.Com.TelleVioCatalogueCOMInterface"), TelleVio.Desktop.Com.TelleVioCatalogueCOMInterface)
        Catalogue.SetInterfaceData("<COMParameters xmlns=""www.rennodor.de""><Kunde>Jane Doe</Kunde><KBA>0603-123</KBA><Kennz>B-XY 123</Kennz></COMParameters>")
        Catalogue.SetKtypNr(4711)
        Catalogue.SetButtonText("Take over")
        Catalogue.StartApplication()
        Application.Run()
    End Sub

    Private Sub Catalogue_ApplicationStarted() Handles Catalogue.ApplicationStarted
        Console.WriteLine("workshop: catalogue started")
    End Sub

    Private Sub Catalogue_MsgStatus(status As Short) Handles Catalogue.MsgStatus
        Console.WriteLine("workshop: status " & status)
    End Sub

    Private Sub Catalogue_CartContent(content As String) Handles Catalogue.CartContent
        Console.WriteLine("workshop: cart taken over" & vbLf & content)
    End Sub

    Private Sub Catalogue_ApplicationClosed() Handles Catalogue.ApplicationClosed
        Console.WriteLine("workshop: labour values per hour " & Catalogue.LabourValuesPerHour() & ", VAT " & Catalogue.TaxValue())
        Console.WriteLine("workshop: kinds of work " & Catalogue.KindOfWork())
        Application.ExitThread()
    End Sub
End Module
