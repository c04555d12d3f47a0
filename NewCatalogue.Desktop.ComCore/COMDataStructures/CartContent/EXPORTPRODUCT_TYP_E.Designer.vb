Namespace COMDataStructures.CartContent

    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class EXPORTPRODUCT_TYP_E

        Private dESCField As EXPORTPRODUCT_TYP_EDESC

        Private aRTNRField As String

        Private aRTICLENUMBERField As String

        Private mANUFACTURERField As String

        Private mANUFACTURERNUMBERField As String

        Private pRICESField As EXPORTPRODUCT_TYP_EPRICES

        Private dISCOUNTField As Integer

        Private vAT_KEYField As Integer

        Private vATField As Integer

        Private uNITField As String

        Private aMOUNTField As Integer

        Private kTYPNRField As Integer

        Private eANField As Object

        Public Property DESC() As EXPORTPRODUCT_TYP_EDESC
            Get
                Return Me.dESCField
            End Get
            Set(value As EXPORTPRODUCT_TYP_EDESC)
                Me.dESCField = value
            End Set
        End Property

        Public Property ARTNR() As String
            Get
                Return Me.aRTNRField
            End Get
            Set(value As String)
                Me.aRTNRField = value
            End Set
        End Property

        Public Property ARTICLENUMBER() As String
            Get
                Return Me.aRTICLENUMBERField
            End Get
            Set(value As String)
                Me.aRTICLENUMBERField = value
            End Set
        End Property

        Public Property MANUFACTURER() As String
            Get
                Return Me.mANUFACTURERField
            End Get
            Set(value As String)
                Me.mANUFACTURERField = value
            End Set
        End Property

        Public Property MANUFACTURERNUMBER() As String
            Get
                Return Me.mANUFACTURERNUMBERField
            End Get
            Set(value As String)
                Me.mANUFACTURERNUMBERField = value
            End Set
        End Property

        Public Property PRICES() As EXPORTPRODUCT_TYP_EPRICES
            Get
                Return Me.pRICESField
            End Get
            Set(value As EXPORTPRODUCT_TYP_EPRICES)
                Me.pRICESField = value
            End Set
        End Property

        Public Property DISCOUNT() As Integer
            Get
                Return Me.dISCOUNTField
            End Get
            Set(value As Integer)
                Me.dISCOUNTField = value
            End Set
        End Property

        Public Property VAT_KEY() As Integer
            Get
                Return Me.vAT_KEYField
            End Get
            Set(value As Integer)
                Me.vAT_KEYField = value
            End Set
        End Property

        Public Property VAT() As Integer
            Get
                Return Me.vATField
            End Get
            Set(value As Integer)
                Me.vATField = value
            End Set
        End Property

        Public Property UNIT() As String
            Get
                Return Me.uNITField
            End Get
            Set(value As String)
                Me.uNITField = value
            End Set
        End Property

        Public Property AMOUNT() As Integer
            Get
                Return Me.aMOUNTField
            End Get
            Set(value As Integer)
                Me.aMOUNTField = value
            End Set
        End Property

        Public Property KTYPNR() As Integer
            Get
                Return Me.kTYPNRField
            End Get
            Set(value As Integer)
                Me.kTYPNRField = value
            End Set
        End Property

        Public Property EAN() As Object
            Get
                Return Me.eANField
            End Get
            Set(value As Object)
                Me.eANField = value
            End Set
        End Property
    End Class

End Namespace
