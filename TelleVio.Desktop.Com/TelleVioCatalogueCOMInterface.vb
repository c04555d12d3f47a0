Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports NewCatalogue.Desktop
Imports NewCatalogue.Desktop.ComCore
Imports NewCatalogue.Desktop.Interfaces

''' <summary>
''' ComClass exposes the public members through COM and publishes the events below as the COM event
''' interface.
''' </summary>
<ComClass(TelleVioCatalogueCOMInterface.ClassId, TelleVioCatalogueCOMInterface.InterfaceId, TelleVioCatalogueCOMInterface.EventsId)> Public Class TelleVioCatalogueCOMInterface
    Implements ICatalogueCOMInterface

#Region "Component Service Settings"
    ''' <summary>
    ''' These GUIDs identify the class, its interface and its event interface to COM. Existing
    ''' callers are bound to them, so they must not change.
    ''' </summary>
    Public Const ClassId As String = "ACB6284E-2C33-496B-8AAC-ECC0C13F8076"
    Public Const InterfaceId As String = "A531C27E-526E-4973-84B8-9293B0A02B8C"
    Public Const EventsId As String = "AF921843-7617-4A13-ACD7-D86422C427E4"
#End Region


#Region "Eventdeclaration"
    Public Event MsgStatus(status As Short) Implements ICatalogueCOMInterface.MsgStatus
    ''' <summary>
    ''' The ByRef parameters match the interface signature. They are not read back after raising.
    ''' </summary>
    Public Event MsgCommand(ByRef lComm As Integer, ByRef lArg As Integer) Implements ICatalogueCOMInterface.MsgCommand
    Public Event MsgString(ByRef lComm As Integer, ByRef sArg As String) Implements ICatalogueCOMInterface.MsgString
    Public Event CartContent(content As String) Implements ICatalogueCOMInterface.CartContent
    Public Event ApplicationStarted() Implements ICatalogueCOMInterface.ApplicationStarted
    Public Event ApplicationClosed() Implements ICatalogueCOMInterface.ApplicationClosed
#End Region


    Private _newCatManager As ICatalogueManager
    Private _logger As CatalogueModule.Infrastructure.Logging.ILogger

    ''' <summary>
    ''' Initializes a new instance of the <see cref="TelleVioCatalogueCOMInterface"/> class.
    ''' </summary>
    Public Sub New()
        ' The logger has to exist before the manager, because the manager is built with it and
        ' every call logs through it.
        _logger = CatalogueModule.Infrastructure.Logging.LoggerFactory.CreateLogger()
        InitializeNewCatalogueManager(_logger)
    End Sub


    ''' <summary>
    ''' Gets the catalog manager. If catalog manager is not initialized, this method will perform the initialization.
    ''' </summary>
    ''' <returns>The ICatalogManager implementation.</returns>
    Private Function GetCatalogueManager() As ICatalogueManager
        ' The manager is created on demand if the field holds Nothing, so every public member can
        ' call through this getter.
        If (_newCatManager Is Nothing) Then
            InitializeNewCatalogueManager(_logger)
        End If
        Return _newCatManager
    End Function

    ''' <summary>
    ''' Initializes the new catalogue manager and subscribes to all the required events.
    ''' </summary>
    ''' <param name="logger">The logger.</param>
    Private Sub InitializeNewCatalogueManager(logger As CatalogueModule.Infrastructure.Logging.ILogger)
        _newCatManager = New CatalogueModule.CatalogueManager(logger)
        ' The handlers are attached when the manager is created, before any StartApplication call,
        ' so start, close and cart events are relayed from the first run.
        AddHandler _newCatManager.ApplicationClosed, AddressOf NewCatalogueManager_ApplicationClosedHandler
        AddHandler _newCatManager.ApplicationStarted, AddressOf NewCatalogueManager_ApplicationStartedHandler
        AddHandler _newCatManager.ProcessContentTakenOver, AddressOf NewCatalogueManager_ProcessContentTakenOver
    End Sub

    Private Sub CleanUpNewCatalogueManager()
        RemoveHandler _newCatManager.ApplicationClosed, AddressOf NewCatalogueManager_ApplicationClosedHandler
    End Sub

#Region "Handlers for the Events raised in the New CatalogueManager"

    ''' <summary>
    ''' Handles the ApplicationStarted event of the CatalogueManager.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    Private Sub NewCatalogueManager_ApplicationStartedHandler(sender As Object, e As EventArgs)
        ' The COM2 event is raised first and the COM1 status 101 second, so callers of either
        ' interface learn of the start.
        RaiseEvent ApplicationStarted()
        FunctionCallLogger("COM2 Event: ApplicationStarted", "")
        RaiseEvent MsgStatus(101)
        FunctionCallLogger("COM1 Event: MsgStatus", "101")
    End Sub

    ''' <summary>
    ''' Handles the ApplicationClosed event of the CatalogueManager.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    Private Sub NewCatalogueManager_ApplicationClosedHandler(sender As Object, e As EventArgs)
        ' Status 100 mirrors 101 on start and is the COM1 signal that the catalogue has closed.
        RaiseEvent ApplicationClosed()
        FunctionCallLogger("COM2 Event: ApplicationClosed", "")
        RaiseEvent MsgStatus(100)
        FunctionCallLogger("COM1 Event: MsgStatus", "100")
    End Sub

    ''' <summary>
    ''' Handles the Event raised when the cart received with the catalog is taken over.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="ProcessContentTakenOverEventArgs"/> instance containing the event data.</param>
    Private Sub NewCatalogueManager_ProcessContentTakenOver(sender As Object, e As ProcessContentTakenOverEventArgs)
        Dim dataMapper As New COMDataMapper
        Dim dataSerializer As New COMDataSerializer
        ' This setting is read on every cart handover rather than once, so its current value
        ' applies to each export.
        Dim workUnitWorkPosExportSetting As Boolean = CatalogueModule.Infrastructure.Options.CatalogModuleExposedSettings.ShouldCOMUseWorkUnitsForWorksPositionsExport()
        Dim cartExport As COMDataStructures.CartContent.EXPORT = dataMapper.MapNCProcessContentToCOMCartContent(e.NCProcessContent, workUnitWorkPosExportSetting, e.TransferZeroValues, e.AddWorksNumbersToDescriptions)
        Dim serializedCartContent As String = dataSerializer.Serialize(cartExport)


        ' The same cart XML is raised twice: once as CartContent for COM2 callers and once as
        ' MsgString code 105 for COM1 callers. Both must stay so that both kinds of caller receive
        ' it.
        RaiseEvent CartContent(serializedCartContent)
        ' The cart XML is left out of the log because of its size. KindOfWork, by contrast, logs
        ' its whole output.
        FunctionCallLogger("COM2 Event: CartContent", "We do not log cart content, it's too big")
        ' Changes a handler makes through the ByRef arguments are not read back.
        RaiseEvent MsgString(105, serializedCartContent)
        FunctionCallLogger("COM1 Event: MsgString", "105")

    End Sub

#End Region

    ''' <summary>
    ''' adds a command to the catalog
    ''' </summary>
    ''' <param name="lComm">command Code</param>
    ''' <param name="lArg">command Args</param>
    ''' <remarks>Please notice: lComm and lArg are actually declard in the interface as Out Parameters but actually acts rather like In Parameters.</remarks>
    Public Sub SendCommand(ByRef lComm As Integer, ByRef lArg As Integer) Implements ICatalogueCOMInterface.SendCommand
        ' Only codes 0, 1, 2 and 4 do anything. Code 3 and any unknown code are ignored, and no
        ' status event is raised for them.
        Select Case lComm
            Case 0
                'nascondi bottone
                FunctionCallLogger("COM1 Function: SendCommand", "lComm: 0")
                GetCatalogueManager().SetButtonVisibility(False)
            Case 1
                'display button
                FunctionCallLogger("COM1 Function: SendCommand", "lComm: 1")
                GetCatalogueManager().SetButtonVisibility(True)
            Case 2
                'setto la konto in Katalog
                FunctionCallLogger("COM1 Function: SendCommand", "lComm: 2, lArg: " & lArg.ToString)
                GetCatalogueManager().SetKtypNr(lArg)
                ' Status 103 acknowledges to COM1 callers that a vehicle identifier was set. Codes
                ' 2 and 4 here and codes 3 and 5 in SendString raise it, but the COM2 setters do
                ' not.
                RaiseEvent MsgStatus(103)
                FunctionCallLogger("COM1 Event: MsgStatus", "103")
            Case 3

            Case 4
                FunctionCallLogger("COM1 Function: SendCommand", "lComm: 4, lArg: " & lArg.ToString)
                ' The argument is zero-padded to six digits before it is passed on, so 1234
                ' becomes "001234", while longer numbers pass unchanged. SetNatcode does not pad.
                GetCatalogueManager().SetATNatcode(FormatNatCodeAndCHTyp(lArg))
                RaiseEvent MsgStatus(103)
                FunctionCallLogger("COM1 Event: MsgStatus", "103")
        End Select
    End Sub

    ''' <summary>
    ''' adds a parameter string to the catalog
    ''' </summary>
    ''' <param name="lComm">command Code</param>
    ''' <param name="sArg">String</param>
    ''' <remarks>Please notice: lComm is  declared in the interface as Out Parameters but actually acts rather like In Parameter.</remarks>
    Public Sub SendString(ByRef lComm As Integer, ByRef sArg As String) Implements ICatalogueCOMInterface.SendString
        ' Only codes 1, 3 and 5 are handled. Other codes are ignored without a status event.
        Select Case lComm
            Case 1
                FunctionCallLogger("COM1 Function: sendString", "lComm: 1, lArg: " & sArg)
                GetCatalogueManager().SetButtonText(sArg)
            Case 5
                FunctionCallLogger("COM1 Function: sendString", "lComm: 5, lArg: " & sArg)
                ' The type is upper-cased here but not in SetCHTyp. A Nothing sArg throws at
                ' ToUpper before anything reaches the manager.
                GetCatalogueManager().SetCHTyp(sArg.ToUpper)
                RaiseEvent MsgStatus(103)
                FunctionCallLogger("COM1 Event: MsgStatus", "103")
            Case 3
                FunctionCallLogger("COM1 Function: sendString", "lComm: 3, lArg: " & sArg)
                GetCatalogueManager.SetKBA(sArg)
                RaiseEvent MsgStatus(103)
                FunctionCallLogger("COM1 Event: MsgStatus", "103")
        End Select
    End Sub

    ''' <summary>
    ''' stops the catalog module
    ''' </summary>
    Public Sub StopKatalog() Implements ICatalogueCOMInterface.StopKatalog
        FunctionCallLogger("COM1 Function: StopKatalog", "")
        ' Status 102 is raised after CloseApplication returns.
        GetCatalogueManager.CloseApplication()

        'This event is deprecated. (Automatically globally raised by the interface when closing
        RaiseEvent MsgStatus(102)
        FunctionCallLogger("COM1 Event: MsgStatus", "102")
    End Sub

    ''' <summary>
    ''' gets the  'Stundenwert
    ''' </summary>
    ''' <returns>'Stundenwert * 100 Integer</returns>
    Public Function UnitAWCnt() As Integer Implements ICatalogueCOMInterface.UnitAWCnt
        FunctionCallLogger("COM1 Function: UnitAWCnt", "")
        ' The result is scaled by 100 so it travels as a whole number, so 85 is returned as 8500.
        ' LabourValuesPerHour returns the same scaled value.
        Return GetCatalogueManager().LabourValuesPerHour * 100
    End Function

    ''' <summary>
    ''' gets the MWST
    ''' </summary>
    ''' <returns>MWST * 100 Integer</returns>
    Public Function Mwst() As Integer Implements ICatalogueCOMInterface.Mwst
        FunctionCallLogger("COM1 Function: Mwst", "")
        ' The tax value is scaled the same way, so 19 is returned as 1900. TaxValue returns the
        ' same result.
        Return GetCatalogueManager.TaxValue * 100
    End Function

    ''' <summary>
    ''' gets the List of Arbeitswerttypen
    ''' </summary>
    ''' <returns>A string representing a XML Serialized Object of Type DataStructures.Arbeitwerttypen</returns>
    Public Function AWIdx() As String Implements ICatalogueCOMInterface.AWIdx
        FunctionCallLogger("COM1 Function: AWIdx", "")
        ' This returns the same XML as KindOfWork.
        Return GetSerializedKindsOfWorks()
    End Function

    ''' <summary>
    ''' sends a message with status
    ''' </summary>
    ''' <param name="status"></param>
    ''' <remarks>This function is declared UNDOCUMENTED, but present in versions used by legacy applications</remarks>
    Public Sub SendMsg(ByRef status As Integer) Implements ICatalogueCOMInterface.SendMsg
        FunctionCallLogger("COM1 Function (UNDOCUMENTED): SendMsg", status.ToString)
        ' The status is narrowed to Short for the event, so it must lie within -32768 to 32767.
        RaiseEvent MsgStatus(CShort(status))
        FunctionCallLogger("COM1 Event: MsgStatus", status.ToString)
    End Sub

    ''' <summary>
    ''' Sends a message with a specific code and string
    ''' </summary>
    ''' <param name="lComm">The l comm.</param>
    ''' <param name="sArg">The s arg.</param>
    ''' <remarks>This function is declared UNDOCUMENTED, but present in versions used by legacy applications</remarks>
    Public Sub SendStringToClient(ByRef lComm As Integer, ByRef sArg As String) Implements ICatalogueCOMInterface.SendStringToClient
        FunctionCallLogger("COM1 Function (UNDOCUMENTED): SendStringToClient", "lComm: " & lComm.ToString & "sArg: " & sArg)
        ' The event always carries code 105, whatever lComm holds. lComm is only logged.
        RaiseEvent MsgString(105, sArg)
        FunctionCallLogger("COM1 Event: MsgString", "105, " & sArg)
    End Sub

    ''' <summary>
    ''' Starts the catalog module
    ''' </summary>
    Public Sub StartApplication() Implements ICatalogueCOMInterface.StartApplication
        FunctionCallLogger("COM2 Function: StartApplication", "")
        GetCatalogueManager.StartApplication()
    End Sub

    ''' <summary>
    ''' Closes the catalog module
    ''' </summary>
    Public Sub CloseApplication() Implements ICatalogueCOMInterface.CloseApplication
        FunctionCallLogger("COM2 Function: CloseApplication", "")
        GetCatalogueManager.CloseApplication()
    End Sub

    ''' <summary>
    ''' Sets the interface data.
    ''' </summary>
    ''' <param name="XMLString">The XML string that carries the information structure of COMParameters</param>
    Public Sub SetInterfaceData(XMLString As String) Implements ICatalogueCOMInterface.SetInterfaceData
        FunctionCallLogger("COM2 Function: SetInterfaceData", XMLString)

        ' The XML must deserialize into COMParameters. Its ExtendedParameters part is optional.
        Dim COMParameters As COMParameters = (New COMDataSerializer()).Deserialize(Of COMParameters)(XMLString)

        Dim dm As New COMDataMapper
        Dim interfaceData As Interfaces.DataStructures.InterfaceData = dm.MapCOMParametersToInterfaceInfo(COMParameters)

        ' Exactly one manager call is made. The extended setter is used only when the XML contains
        ' extended parameters.
        If COMParameters.ExtendedParameters IsNot Nothing Then
            Dim exPar As Interfaces.DataStructures.ExtendedParameters = dm.MapComExtendedParametersToExtendedParameters(COMParameters.ExtendedParameters)
            GetCatalogueManager.SetExtendedInterfaceData(interfaceData, exPar)
        Else
            GetCatalogueManager.SetInterfaceData(interfaceData)
        End If
    End Sub

    ''' <summary>
    ''' Sets the vehicle kba number.
    ''' </summary>
    ''' <param name="KBA">The kba number. Can be a valid one or a surrogate</param>
    Public Sub SetKBA(KBA As String) Implements ICatalogueCOMInterface.SetKBA
        FunctionCallLogger("COM2 Function: SetKBA", KBA)
        GetCatalogueManager().SetKBA(KBA)
    End Sub
    ''' <summary>
    ''' Sets the ktyp (technical data number) number of the vehicle.
    ''' </summary>
    ''' <param name="KTypNr">The KTypNr.</param>
    Public Sub SetKtypNr(KTypNr As Integer) Implements ICatalogueCOMInterface.SetKtypNr
        FunctionCallLogger("COM2 Function: SetKtypNr", KTypNr.ToString)
        GetCatalogueManager().SetKtypNr(KTypNr)
    End Sub

    ''' <summary>
    ''' Sets the technical data number of the vehicle.
    ''' </summary>
    ''' <param name="Natcode">The technical data number.</param>
    Public Sub SetNatcode(Natcode As Integer) Implements ICatalogueCOMInterface.SetNatcode
        FunctionCallLogger("COM2 Function: SetNatcode", Natcode.ToString)
        ' Unlike SendCommand code 4, no zero padding is applied here, so 1234 is passed as "1234".
        Me.GetCatalogueManager.SetATNatcode(Natcode.ToString)
    End Sub

    ''' <summary>
    ''' Sets the chassis typology.
    ''' </summary>
    ''' <param name="CHTyp">The chassic type number.</param>
    Public Sub SetCHTyp(CHTyp As String) Implements ICatalogueCOMInterface.SetCHTyp
        FunctionCallLogger("COM2 Function: SetCHTyp", CHTyp)
        Me.GetCatalogueManager.SetCHTyp(CHTyp)
    End Sub

    ''' <summary>
    ''' Sets the vehicle cartype.
    ''' </summary>
    ''' <param name="NTypNr">The ntypenr.</param>
    Public Sub SetNtypNr(NTypNr As Integer) Implements ICatalogueCOMInterface.SetNtypNr
        FunctionCallLogger("COM2 Function: SetNtypNr", NTypNr.ToString)
        GetCatalogueManager().SetNtypNr(NTypNr)
    End Sub

    ''' <summary>
    ''' Sets the system home button text.
    ''' </summary>
    ''' <param name="Name">The name.</param>
    Public Sub SetButtonText(Name As String) Implements ICatalogueCOMInterface.SetButtonText
        FunctionCallLogger("COM2 Function: SetButtonText", Name)
        Me.GetCatalogueManager.SetButtonText(Name)
    End Sub

    ''' <summary>
    ''' Sets the button visibility.
    ''' </summary>
    ''' <param name="visible">if set to <c>true</c> [visible].</param>
    Public Sub SetButtonVisibility(visible As Boolean) Implements ICatalogueCOMInterface.SetButtonVisibility
        FunctionCallLogger("COM2 Function: SetButtonVisibility", visible.ToString)
        Me.GetCatalogueManager.SetButtonVisibility(visible)
    End Sub

    ''' <summary>
    ''' Gets the hour labor rate.
    ''' </summary>
    ''' <returns> The hour labor rate</returns>
    Public Function LabourValuesPerHour() As Integer Implements ICatalogueCOMInterface.LabourValuesPerHour
        Dim retValue As Integer = Me.GetCatalogueManager.LabourValuesPerHour * 100
        FunctionCallLogger("COM2 Function: LabourValuesPerHour", "Output data: " & retValue.ToString)
        Return retValue
    End Function

    ''' <summary>
    ''' Gets the tax value.
    ''' </summary>
    ''' <returns>the tax value</returns>
    Public Function TaxValue() As Integer Implements ICatalogueCOMInterface.TaxValue
        Dim retValue As Integer = Me.GetCatalogueManager.TaxValue * 100
        FunctionCallLogger("COM2 Function: TaxValue", "Output data: " & retValue.ToString)
        Return retValue
    End Function

    ''' <summary>
    ''' Gets the kind of work list. THe list is serialized in XML
    ''' </summary>
    ''' <returns>The serialized list</returns>
    Public Function KindOfWork() As String Implements ICatalogueCOMInterface.KindOfWork
        Dim retValue As String = GetSerializedKindsOfWorks()
        FunctionCallLogger("COM2 Function: KindOfWork", "Output data: " & retValue)
        Return retValue
    End Function


    ''' <summary>
    ''' Starts the catalog in a special use case
    ''' </summary>
    ''' <param name="sKTypNr">The serialized KTypeNumber identifying the vehicle</param>
    Public Sub StartKatalogKTypNr(ByRef sKTypNr As String) Implements ICatalogueCOMInterface.StartKatalogKTypNr
        FunctionCallLogger("COM2 Function: StartKatalogKTypNr", sKTypNr)
        GetCatalogueManager().StartKatalogKTypNr(sKTypNr)
    End Sub

    ''' <summary>
    ''' Undeclared function
    ''' </summary>
    ''' <param name="msg">undocumented string</param>
    Public Sub clsCentroMin_MsgClose(msg As String) Implements ICatalogueCOMInterface.clsCentroMin_MsgClose
        ' This implements the interface member. The argument is ignored, and the call only writes
        ' a log entry.
        FunctionCallLogger("Unknown Function: clsCentroMin_MsgClose", "Does nothing!")
    End Sub


#Region "Private helper methods"
    ''' <summary>
    ''' Pads the nat code and return it as CHTyp.
    ''' In the legacy implementation, the label did say natcode but behind there was a chtyp.
    ''' </summary>
    ''' <param name="lArg">The natcode.</param>
    ''' <returns>The chtyp</returns>
    Private Function FormatNatCodeAndCHTyp(lArg As Integer) As String
        ' CStr gives the plain decimal digits, so 42 goes through the loop as "42" and comes out
        ' as "000042".
        Dim retVal = CStr(lArg)
        'Pad with zeros
        Do While retVal.Length < 6
            retVal = "0" + retVal
        Loop

        Return retVal
    End Function

    ''' <summary>
    ''' The kinds of work are mapped to the export structure and serialized to XML on every call, so
    ''' each call reflects the manager's current list.
    ''' </summary>
    Private Function GetSerializedKindsOfWorks() As String
        Dim dm As New COMDataMapper
        Dim ds As New COMDataSerializer
        'Get KindsOfWorks from CatalogueManager
        Dim list As List(Of Interfaces.DataStructures.KindOfWorkSettings) = GetCatalogueManager.KindOfWork()
        'Transform in export structure
        Dim exportStructureList As COMDataStructures.KindsOfWorks.EXPORT = dm.MapKindOfWorksSettings(list)
        'Serialize and return
        Return ds.Serialize(exportStructureList)
    End Function

    Private Sub FunctionCallLogger(calledFunction As String, callingParameters As String)
        ' Every entry is logged under one component name. The COM1 and COM2 prefixes in
        ' calledFunction show which set of members produced the entry.
        _logger.LogFunctionCall("CatalogCOMInterface", calledFunction, callingParameters)
    End Sub

#End Region

End Class
