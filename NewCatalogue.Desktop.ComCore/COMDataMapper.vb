' Converts catalogue data into the export structures of the COM interface, and converts incoming
' COM vehicle, customer and cart parameters into interface data.
' MapNCProcessContentToCOMCartContent is the main path: it splits the content into article, work
' and text positions, and a private mapper handles each kind. Those mappers share EncodeString for
' XML escaping and MapNCKindOfWorkToPriceIndex for price index letters. Quantities, prices and tax
' rates are multiplied by 100 before export. The class keeps no state, so its methods can be
' called in any order.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Security
Imports System.Text
Imports NewCatalogue.Desktop.ComCore.COMDataStructures
Imports NewCatalogue.Desktop.Interfaces.DataStructures

Public Class COMDataMapper

    ''' <summary>
    ''' Builds one LABOUR entry per setting, in input order. A price of 45.5 is exported as VK 4550.
    ''' The currency is copied without EncodeString.
    ''' </summary>
    Public Function MapKindOfWorksSettings(input As List(Of KindOfWorkSettings)) As COMDataStructures.KindsOfWorks.EXPORT

        Dim Result As New COMDataStructures.KindsOfWorks.EXPORT

        Dim Labours As New List(Of COMDataStructures.KindsOfWorks.EXPORTLABOUR)

        For Each Item In input
            Dim newLabour As New COMDataStructures.KindsOfWorks.EXPORTLABOUR


            ' Kinds of work other than Electronics, Mechanics or Body map to an empty price index.
            newLabour.PRICE_INDEX = MapNCKindOfWorkToPriceIndex(Item.KindOfWork)

            newLabour.PRICES = New COMDataStructures.KindsOfWorks.EXPORTLABOURPRICES

            newLabour.PRICES.VK = Item.Price * 100
            newLabour.PRICES.CURRENCY = Item.Currency

            Labours.Add(newLabour)
        Next

        Result.LABOUR = Labours.ToArray()

        Return Result
    End Function

    ''' <summary>
    ''' Copies the parameters field by field, and each value keeps its Specified flag so the
    ''' receiver can tell set values from defaults. CInt on KTypNr, KW and PS can throw an
    ''' OverflowException for values outside the Integer range.
    ''' </summary>
    Public Function MapCOMParametersToInterfaceInfo(input As COMParameters) As InterfaceData
        Return New InterfaceData With {
            .vehicleCHType = input.CHTyp,
            .vehicleRegistrationDate = input.Erstzulassung,
            .vehicleManufacturerName = input.Hersteller,
            .vehicleEngineCapacity = input.Hubraum.ToString(),
            .vehicleEngineCapacitySpecified = input.HubraumSpecified,
            .vehicleKBANr = input.KBA,
            .vehicleRegistrationNumber = input.Kennz,
            .vehicleMileage = input.KM_Stand,
            .vehicleTypeId = CInt(input.KTypNr),
            .vehicleTypeSpecified = input.KTypNrSpecified,
            .vehicleKW = CInt(input.KW),
            .vehicleKWSpecified = input.KWSpecified,
            .vehicleModelName = input.Modell,
            .vehicleModelDate = input.Modelldatum,
            .vehicleMotorCode = input.MotorCode,
            .vehicleATNatcode = input.Natcode.ToString(),
            .vehicleATNatcodeSpecified = input.NatcodeSpecified,
            .vehicleHP = CInt(input.PS),
            .vehicleHPSpecified = input.PSSpecified,
            .vehicleTypeName = input.Typ,
            .vehicleVIN = input.VIN,
            .customerDisplayName = input.Kunde,
            .customerNumber = input.KundenNr,
            .customerPhoneNumber = input.Tel
        }
    End Function

    Public Function MapComExtendedParametersToExtendedParameters(input As ComExtendedParameters) As ExtendedParameters
        Return New ExtendedParameters With {.externalCartId = input.ExternalCartId}
    End Function

    ''' <summary>
    ''' The three position lists are mapped independently and keep their input order. The three
    ''' flags are passed on unchanged to the work mapper.
    ''' </summary>
    Public Function MapNCProcessContentToCOMCartContent(input As ProcessContent, shouldUseWorkUnitsForWorksExport As Boolean, transferZeroValues As Boolean, addWorksNumbersToDescriptions As Boolean) As COMDataStructures.CartContent.EXPORT
        Dim Result As New COMDataStructures.CartContent.EXPORT


        ' Decides whether each work's description gets extra lines for its inclusive works.
        Dim addInclusiveWorks As Boolean = input.ShowInclusiveTexts

        Result.PRODUCT_TYP_E = (From x In input.ArticlePositions Select MapNCArticleToCOMProduktE(x)).ToArray()

        ' Drops works whose amount is zero or negative unless transferZeroValues is set. With an
        ' amount of 0 and the flag False, the work is omitted. Articles and text positions are
        ' never filtered.
        Result.PRODUCT_TYP_A = (From x As WorkPosition In input.WorkPositions Where x.Quantity.Amount > 0 Or transferZeroValues Select MapNCWorkToCOMProduktA(x, addInclusiveWorks, shouldUseWorkUnitsForWorksExport, addWorksNumbersToDescriptions)).ToArray()




        Result.PRODUCT_TYP_T = (From x In input.TextPositions Select MapNCTextPositionToCOMProduktT(x)).ToArray()

        Return Result
    End Function

    Private Function MapNCArticleToCOMProduktE(input As ArticlePosition) As COMDataStructures.CartContent.EXPORTPRODUCT_TYP_E
        Dim Result As New COMDataStructures.CartContent.EXPORTPRODUCT_TYP_E

        ' An amount of 1.5 is exported as 150.
        Result.AMOUNT = input.Quantity.Amount * 100
        Result.ARTICLENUMBER = EncodeString(input.ArticleNumber)
        ' ARTNR carries the normalised short form, while ARTICLENUMBER keeps the escaped full
        ' number.
        Result.ARTNR = EncodeString(GetShortArticleNumber(input.ArticleNumber))
        Result.DESC = New COMDataStructures.CartContent.EXPORTPRODUCT_TYP_EDESC
        Result.DESC.LINE = EncodeString(input.Designation)
        Result.DISCOUNT = input.Discount
        Result.EAN = Nothing
        ' Without a type id, KTYPNR keeps the default of the new object.
        If input.TypeId.HasValue Then
            Result.KTYPNR = input.TypeId.Value
        End If

        Result.MANUFACTURER = EncodeString(input.ManufacturerName)
        Result.MANUFACTURERNUMBER = input.SupplierId
        Result.UNIT = EncodeString(input.Quantity.Unit)
        Result.PRICES = New COMDataStructures.CartContent.EXPORTPRODUCT_TYP_EPRICES
        Result.PRICES.VK = input.SalesPrice.Amount * 100
        Result.PRICES.EK = input.PurchasePrice.Amount * 100
        Result.PRICES.CURRENCY = EncodeString(input.SalesPrice.Currency)
        ' A rate of 0.19 gives 19.
        Result.VAT = input.TaxRate * 100
        ' A missing IsRemanufacturedPart value counts as False, so the part gets key 2.
        If (input.IsRemanufacturedPart.GetValueOrDefault()) Then
            Result.VAT_KEY = 0
        Else
            Result.VAT_KEY = 2
        End If


        Return Result
    End Function
    Private Function MapNCWorkToCOMProduktA(input As WorkPosition, addInclusiveWorks As Boolean, shouldUseWorkUnitsForWorksExport As Boolean, addWorksNumbersToDescriptions As Boolean) As COMDataStructures.CartContent.EXPORTPRODUCT_TYP_A
        Dim Result As New COMDataStructures.CartContent.EXPORTPRODUCT_TYP_A
        Result.PRICES = New COMDataStructures.CartContent.EXPORTPRODUCT_TYP_APRICES

        ' Hours are used only when the unit is exactly "WorkUnit" (a case-sensitive match) and
        ' work units are not requested for export. For example, a HourlyQuantity of 0.5 gives
        ' AMOUNT 50, priced with the hourly sales price. Any other unit always exports the
        ' quantity and sales price as they are.
        If (input.Quantity.Unit = "WorkUnit" And (shouldUseWorkUnitsForWorksExport = False)) Then
            'Arbeit soll als Stunden abgerechnet werden
            Result.AMOUNT = input.HourlyQuantity.Amount * 100

            Result.PRICES.VK = input.HourlySalesPrice.Amount * 100
            Result.PRICES.CURRENCY = EncodeString(input.HourlySalesPrice.Currency)
        Else
            'Arbeit Soll nach Vergütungs-/Vorgabezeiteinheit (WorkUnit=WVE) abgerechnet werden.

            Result.AMOUNT = input.Quantity.Amount * 100
            Result.PRICES.VK = input.SalesPrice.Amount * 100
            Result.PRICES.CURRENCY = EncodeString(input.SalesPrice.Currency)
        End If


        Dim description As New List(Of String)
        Dim workDescription As String = ""
        ' The first line is built as "WorkNumber Designation (Qualifier) Remark", skipping empty
        ' parts. Number "0101", designation "Oil change" and qualifier "front" give "0101 Oil
        ' change (front)". This line is added even when it stays empty.
        If addWorksNumbersToDescriptions And Not String.IsNullOrEmpty(input.WorkNumber) Then

            workDescription = input.WorkNumber & " "
        End If
        If Not String.IsNullOrEmpty(input.Designation) Then
            workDescription += input.Designation
        End If
        If Not String.IsNullOrEmpty(input.QualifierName) Then
            workDescription += " (" + input.QualifierName + ")"
        End If
        If Not String.IsNullOrEmpty(input.Remark) Then
            workDescription += " " + input.Remark
        End If
        description.Add(workDescription)
        'Für die Inklusivleistungen gilt als Umrechnung, die Anzahl wird direkt hinter dem Kürzel eingefügt
        If addInclusiveWorks Then


            ' With work numbers, a line looks like "0202 - Filter - 2 pcs". The quantity suffix
            ' appears only when OriginalQuantity exists and is positive, and the amount is
            ' formatted with the current culture. Without work numbers, only the name is written,
            ' indented by five spaces.
            For Each Item As InclusiveWork In input.InclusiveWorks
                Dim descriptionLine As String = ""
                'UntereLeistungen sind jeweils mit 5 Leerzeichen einzurücken

                If addWorksNumbersToDescriptions Then
                    If Not (String.IsNullOrEmpty(Item.WorkNumber)) Then
                        descriptionLine = Item.WorkNumber + " "
                    End If
                    descriptionLine = descriptionLine + "- " + Item.Name
                    If Not (Item.OriginalQuantity Is Nothing) AndAlso (Item.OriginalQuantity.Amount > 0) Then
                        descriptionLine = descriptionLine + " - " + Item.OriginalQuantity.Amount.ToString + " " + Item.OriginalQuantity.Unit

                    End If
                Else
                    descriptionLine = "     " & Item.Name
                End If
                description.Add(descriptionLine)
            Next
        End If

        ' Each line is escaped separately, so DESC holds one element per description line.
        Result.DESC = (From x In description Select Me.EncodeString(x)).ToArray
        Result.DISCOUNT = input.Discount
        Result.KTYPNR = input.TypeId
        Result.PRICE_INDEX = MapNCKindOfWorkToPriceIndex(input.WorkType)
        Result.VAT = input.TaxRate * 100

        Return Result
    End Function
    ''' <summary>
    ''' A text position becomes a single escaped description line.
    ''' </summary>
    Private Function MapNCTextPositionToCOMProduktT(input As TextPosition) As COMDataStructures.CartContent.EXPORTPRODUCT_TYP_T
        Dim Result As New COMDataStructures.CartContent.EXPORTPRODUCT_TYP_T
        Result.DESC = New COMDataStructures.CartContent.EXPORTPRODUCT_TYP_TDESC

        Result.DESC.LINE = EncodeString(input.Text)
        Return Result
    End Function
    ''' <summary>
    ''' Null or empty input becomes "". Otherwise SecurityElement.Escape replaces &lt;, &gt;, &amp;,
    ''' quote and apostrophe with XML entities, so "A&amp;B" becomes "A&amp;amp;B".
    ''' </summary>
    Private Function EncodeString(input As String) As String
        If String.IsNullOrEmpty(input) Then
            Return ""
        Else
            Return SecurityElement.Escape(input)
        End If
    End Function

    ''' <summary>
    ''' The match is case-sensitive, so "electronics" yields "". Null or blank input also yields "".
    ''' </summary>
    Private Function MapNCKindOfWorkToPriceIndex(input As String) As String
        If String.IsNullOrWhiteSpace(input) Then
            Return ""
        ElseIf input = "" Then
            Return ""
        ElseIf input = "Electronics" Then
            Return "E"
        ElseIf input = "Mechanics" Then
            Return "M"
        ElseIf input = "Body" Then
            Return "C"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Walks the string from the end, so that Remove at index i does not shift characters that have
    ''' not been visited yet. Digits and A-Z are kept, a-z is uppercased, and the listed umlauts and
    ''' Polish letters fold to their base capital. Other ASCII characters, such as spaces and
    ''' dashes, are removed. Tracing "ab-12 ö" gives "AB12O".
    ''' </summary>
    Private Function GetShortArticleNumber(input As String) As String
        Dim output As New StringBuilder(input)

        For i As Integer = (output.Length - 1) To 0 Step -1
            Select Case output(i)
                Case "0"c To "9"c
                ' This case has an empty body, so uppercase letters stay unchanged instead of
                ' falling through to Case Else.
                Case "A"c To "Z"c
                Case "a"c To "z"c
                    output(i) = Char.ToUpper(output(i))
                Case "ä"c, "Ä"c, "ą"c, "Ą"c
                    output(i) = "A"c
                Case "ć"c, "Ć"c
                    output(i) = "C"c
                Case "ę"c, "Ę"c
                    output(i) = "E"c
                Case "ł"c, "Ł"c
                    output(i) = "L"c
                Case "ń"c, "Ń"c
                    output(i) = "N"c
                Case "ö"c, "Ö"c, "ó"c, "Ó"c
                    output(i) = "O"c
                Case "ß"c, "ś"c, "Ś"c
                    output(i) = "S"c
                Case "ü"c, "Ü"c
                    output(i) = "U"c
                Case "ź"c, "Ź"c, "ż"c, "Ż"c
                    output(i) = "Z"c
                ' A non-breaking space is removed explicitly. In Case Else its Asc value can
                ' exceed 127, which would keep it.
                Case ChrW(160)
                    output.Remove(i, 1)
                Case Else
                    ' Characters whose Asc value is above 127 and that are not listed above are
                    ' kept and uppercased. Every remaining character is removed.
                    If Asc(output(i).ToString()) > 127 Then
                        output(i) = Char.ToUpper(output(i))
                    Else
                        output.Remove(i, 1)
                    End If
            End Select
        Next

        Return output.ToString()
    End Function

End Class
