' Declares the members a catalogue component offers to its caller. Single values go in through the
' Set methods, and an XML string goes in through SetInterfaceData. Numbers and strings pass both
' ways through the Send methods and the Msg events. The CartContent and application start and
' close events report outward.
Imports NewCatalogue.Desktop.ComCore.COMDataStructures.CartContent

Public Interface ICatalogueCOMInterface

#Region "Delegates and Events"

    Delegate Sub MsgStatusEventHandler(status As Short)

    Event MsgStatus As MsgStatusEventHandler

    ''' <summary>
    ''' Both arguments are ByRef, so a handler can change them, and the code that raised the event
    ''' sees the new values once RaiseEvent returns.
    ''' </summary>
    Delegate Sub MsgCommandEventHandler(ByRef lComm As Integer, ByRef lArg As Integer)

    Event MsgCommand As MsgCommandEventHandler

    Delegate Sub MsgStringEventHandler(ByRef lComm As Integer, ByRef sArg As String)

    Event MsgString As MsgStringEventHandler

    Delegate Sub CartContentEventHandler(content As String)

    Event CartContent As CartContentEventHandler

    Delegate Sub ApplicationStartedEventHandler()

    Event ApplicationStarted As ApplicationStartedEventHandler

    Delegate Sub ApplicationClosedEventHandler()

    Event ApplicationClosed As ApplicationClosedEventHandler

#End Region

#Region "Methods"

    Function AWIdx() As String

    Sub clsCentroMin_MsgClose(msg As String)

    Sub CloseApplication()

    Function KindOfWork() As String

    Function LabourValuesPerHour() As Integer

    Function Mwst() As Integer

    ''' <summary>
    ''' ByRef lets an implementation overwrite the caller's variables. If a literal is passed, only
    ''' a hidden temporary is changed.
    ''' </summary>
    Sub SendCommand(ByRef lComm As Integer, ByRef lArg As Integer)

    Sub SendMsg(ByRef status As Integer)

    Sub SendString(ByRef lComm As Integer, ByRef sArg As String)

    Sub SendStringToClient(ByRef lComm As Integer, ByRef sArg As String)

    Sub SetButtonText(Name As String)

    Sub SetButtonVisibility(visible As Boolean)

    Sub SetCHTyp(CHTyp As String)

    Sub SetInterfaceData(XMLString As String)

    Sub SetKBA(KBA As String)

    Sub SetKtypNr(KTypNr As Integer)

    Sub SetNatcode(Natcode As Integer)

    Sub SetNtypNr(NTypNr As Integer)

    Sub StartApplication()

    ''' <summary>
    ''' Takes the number as a ByRef String, unlike SetKtypNr, which takes an Integer.
    ''' </summary>
    Sub StartKatalogKTypNr(ByRef sKTypNr As String)

    Sub StopKatalog()

    Function TaxValue() As Integer

    Function UnitAWCnt() As Integer

#End Region

End Interface
