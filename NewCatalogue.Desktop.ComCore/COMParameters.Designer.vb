Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 XmlTypeAttribute(AnonymousType:=true, [Namespace]:="www.rennodor.de"),  _
 XmlRootAttribute([Namespace]:="www.rennodor.de", IsNullable:=false)>  _
Partial Public Class COMParameters
        
        Private programmnameField As String
        
        Private herstellerField As String
        
        Private modellField As String
        
        Private typField As String
        
        Private kBAField As String
        
        ''' <summary>
        ''' This is unsigned, so an XML value below 0 or above 4294967295 makes Deserialize throw.
        ''' SetKtypNr on the interface takes a signed Integer.
        ''' </summary>
        Private kTypNrField As UInteger
        
        ''' <summary>
        ''' XmlSerializer writes KTypNr only while this flag is True, and sets it True when the
        ''' element is read. Setting KTypNr alone therefore leaves it out of the XML, and False with
        ''' KTypNr 0 means "not sent", unlike a sent 0. Natcode, Hubraum, KW and PS follow the same
        ''' rule.
        ''' </summary>
        Private kTypNrFieldSpecified As Boolean
        
        Private natcodeField As UInteger
        
        Private natcodeFieldSpecified As Boolean
        
        Private cHTypField As String
        
        Private vINField As String
        
        Private kennzField As String
        
        ''' <summary>
        ''' Dates and mileage are kept as free text. Nothing here checks or parses their format.
        ''' </summary>
        Private modelldatumField As String
        
        Private erstzulassungField As String
        
        Private kM_StandField As String
        
        Private hubraumField As UInteger
        
        Private hubraumFieldSpecified As Boolean
        
        Private kwField As UInteger
        
        Private kwFieldSpecified As Boolean
        
        Private psField As UInteger
        
        Private psFieldSpecified As Boolean
        
        Private motorCodeField As String
        
        Private kundeField As String
        
        Private kundenNrField As String
        
        Private telField As String

        ''' <summary>
        ''' A Nothing value is left out of the XML and stays Nothing when the element is missing, so
        ''' readers must check it before using ExternalCartId.
        ''' </summary>
        Private _extendedParametersField As ComExtendedParameters

        '''<remarks/>
        Public Property Programmname() As String
            Get
                Return Me.programmnameField
            End Get
            Set
                Me.programmnameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Hersteller() As String
            Get
                Return Me.herstellerField
            End Get
            Set
                Me.herstellerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Modell() As String
            Get
                Return Me.modellField
            End Get
            Set
                Me.modellField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Typ() As String
            Get
                Return Me.typField
            End Get
            Set
                Me.typField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property KBA() As String
            Get
                Return Me.kBAField
            End Get
            Set
                Me.kBAField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property KTypNr() As UInteger
            Get
                Return Me.kTypNrField
            End Get
            Set
                Me.kTypNrField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnoreAttribute()>  _
        Public Property KTypNrSpecified() As Boolean
            Get
                Return Me.kTypNrFieldSpecified
            End Get
            Set
                Me.kTypNrFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Natcode() As UInteger
            Get
                Return Me.natcodeField
            End Get
            Set
                Me.natcodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnoreAttribute()>  _
        Public Property NatcodeSpecified() As Boolean
            Get
                Return Me.natcodeFieldSpecified
            End Get
            Set
                Me.natcodeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CHTyp() As String
            Get
                Return Me.cHTypField
            End Get
            Set
                Me.cHTypField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property VIN() As String
            Get
                Return Me.vINField
            End Get
            Set
                Me.vINField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Kennz() As String
            Get
                Return Me.kennzField
            End Get
            Set
                Me.kennzField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Modelldatum() As String
            Get
                Return Me.modelldatumField
            End Get
            Set
                Me.modelldatumField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Erstzulassung() As String
            Get
                Return Me.erstzulassungField
            End Get
            Set
                Me.erstzulassungField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property KM_Stand() As String
            Get
                Return Me.kM_StandField
            End Get
            Set
                Me.kM_StandField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Hubraum() As UInteger
            Get
                Return Me.hubraumField
            End Get
            Set
                Me.hubraumField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnoreAttribute()>  _
        Public Property HubraumSpecified() As Boolean
            Get
                Return Me.hubraumFieldSpecified
            End Get
            Set
                Me.hubraumFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property KW() As UInteger
            Get
                Return Me.kwField
            End Get
            Set
                Me.kwField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnoreAttribute()>  _
        Public Property KWSpecified() As Boolean
            Get
                Return Me.kwFieldSpecified
            End Get
            Set
                Me.kwFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PS() As UInteger
            Get
                Return Me.psField
            End Get
            Set
                Me.psField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnoreAttribute()>  _
        Public Property PSSpecified() As Boolean
            Get
                Return Me.psFieldSpecified
            End Get
            Set
                Me.psFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MotorCode() As String
            Get
                Return Me.motorCodeField
            End Get
            Set
                Me.motorCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Kunde() As String
            Get
                Return Me.kundeField
            End Get
            Set
                Me.kundeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property KundenNr() As String
            Get
                Return Me.kundenNrField
            End Get
            Set
                Me.kundenNrField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Tel() As String
            Get
                Return Me.telField
            End Get
            Set
                Me.telField = value
            End Set
        End Property

        Public Property ExtendedParameters() As ComExtendedParameters
            Get
                Return _extendedParametersField
            End Get
            Set
                _extendedParametersField = value
            End Set
        End Property
    End Class

    Public Class ComExtendedParameters

        Private externalCartIdField As String

        Public Property ExternalCartId() As String
            Get
                Return externalCartIdField
            End Get
            Set
                externalCartIdField = value
            End Set
        End Property
    End Class
