Imports System.Xml.Serialization
Imports NewCatalogue.Desktop.ComCore.COMDataStructures.AllocateCart

Partial Public Class COMParameters
    Private _Ziel As String
    Public Property Ziel As String
        Get
            ' Any stored value other than Cancel, compared case-insensitively, reads back as
            ' Back, so an unset Ziel yields Back.
            Return IIf(String.Equals(_Ziel, Returns.Cancel, StringComparison.OrdinalIgnoreCase), Returns.Cancel, Returns.Back)
        End Get
        Set(ByVal value As String)
            ' The value is normalised on write as well: Nothing, empty or unknown targets are
            ' stored as Back.
            _Ziel = IIf(String.Equals(value, Returns.Cancel, StringComparison.OrdinalIgnoreCase), Returns.Cancel, Returns.Back)
        End Set
    End Property
    Public Property TecDocActive As Boolean
    Public Property OwnNumberActive As Boolean
    Public Property OwnNumber As String
    Public Property RegNr As String
    Public Property CustomerId As Integer
    ''' <summary>
    ''' Die WorkshopID um zu identifizieren, welche die kommunizierende Werkstatt ist.
    '''Dies benötigt WinTecDoc beim Aufrufen der Preisabfrage,
    ''' um konfigurierte Händler nach Qualifier auch wirklich bei allen Artikeln
    ''' anzuzeigen.
    ''' (Achtung logische, nicht physikalische ID!!)
    ''' </summary>
    Public Property WorkshopID As UInt32
    ''' <summary>
    ''' Under the XmlSerializer Specified convention, WorkshopID is written only when this is
    ''' True. Otherwise it is omitted even if non-zero.
    ''' </summary>
    Public Property WorkshopIDSpecified As Boolean

    Public Property ArticleSortCriteria As Integer



#Region "KBA"
    ''' <summary><para>*wechselt alle 3 Jahre (08, 11, 14, 17 ...), Anzeigemöglichkeit für das Jahr der Erstzulassung; wird oft geändert!*</para></summary>
    Public Property Baujahr As String
    ''' <summary>Begriff nur bei Interessenten üblich</summary>
    Public Property Finanziert As String
    Public Property Modelljahr As String
    ''' <summary>
    ''' Im Rückgabe Dokument false, im Anfrage Dokument true,
    ''' wenn der Bestand nicht aktualisiert werden soll
    '''</summary>
    Public Property NoStockUpdate As Boolean


#End Region


#Region "EAN"
#End Region

#Region "TecDoc"
    Public Property MessageId As String
#End Region


End Class
