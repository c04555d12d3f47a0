' Holds one exported product as an object that XmlSerializer reads and writes: each public
' property becomes a child element of the same name, and every getter and setter passes straight
' through to its private backing field. Price details live in a separate EXPORTPRODUCT_TYP_APRICES
' object, and description text is kept as a string array. Because the type is marked anonymous, it
' stands for an element's inline content rather than a named schema type.
Imports System.Xml.Serialization

Namespace COMDataStructures.CartContent
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 XmlTypeAttribute(AnonymousType:=true)>  _
Public Class EXPORTPRODUCT_TYP_A
    
    Private dESCField() As String
    
    ''' <summary>
    ''' When Nothing, the PRICES element is left out on serialization.
    ''' </summary>
    Private pRICESField As EXPORTPRODUCT_TYP_APRICES
    
    ''' <summary>
    ''' The Integer fields default to 0 and have no matching Specified member, so each is written
    ''' even when it is 0. A missing element reads back as 0.
    ''' </summary>
    Private dISCOUNTField As Integer
    
    Private vATField As Integer
    
    Private pRICE_INDEXField As String
    
    Private aMOUNTField As Integer
    
    Private kTYPNRField As Integer
    
    '''<remarks/>
    <XmlArrayItemAttribute("LINE", IsNullable:=false)>  _
    Public Property DESC() As String()
        Get
            ' Returns the stored array reference, so changing its items changes this object. On
            ' serialization it becomes a DESC element with one LINE child per string.
            Return Me.dESCField
        End Get
        Set
            Me.dESCField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property PRICES() As EXPORTPRODUCT_TYP_APRICES
        Get
            Return Me.pRICESField
        End Get
        Set
            Me.pRICESField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property DISCOUNT() As Integer
        Get
            Return Me.dISCOUNTField
        End Get
        Set
            Me.dISCOUNTField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property VAT() As Integer
        Get
            Return Me.vATField
        End Get
        Set
            Me.vATField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property PRICE_INDEX() As String
        Get
            Return Me.pRICE_INDEXField
        End Get
        Set
            Me.pRICE_INDEXField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property AMOUNT() As Integer
        Get
            Return Me.aMOUNTField
        End Get
        Set
            Me.aMOUNTField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property KTYPNR() As Integer
        Get
            Return Me.kTYPNRField
        End Get
        Set
            Me.kTYPNRField = value
        End Set
    End Property
End Class
End Namespace
