Namespace COMDataStructures.CartContent
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     XmlTypeAttribute(AnonymousType:=True),
     XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class EXPORT

        Private pRODUCT_TYP_EField As EXPORTPRODUCT_TYP_E()

        Private pRODUCT_TYP_AField As EXPORTPRODUCT_TYP_A()

        Private pRODUCT_TYP_TField As EXPORTPRODUCT_TYP_T()

        '''<remarks/>
        <XmlElementAttribute("PRODUCT_TYP_E")>
        Public Property PRODUCT_TYP_E() As EXPORTPRODUCT_TYP_E()
            Get
                Return Me.pRODUCT_TYP_EField
            End Get
            Set(value As EXPORTPRODUCT_TYP_E())
                Me.pRODUCT_TYP_EField = value
            End Set
        End Property

        '''<remarks/>
        <XmlElementAttribute("PRODUCT_TYP_A")>
        Public Property PRODUCT_TYP_A() As EXPORTPRODUCT_TYP_A()
            Get
                Return Me.pRODUCT_TYP_AField
            End Get
            Set(value As EXPORTPRODUCT_TYP_A())
                Me.pRODUCT_TYP_AField = value
            End Set
        End Property

        '''<remarks/>
        <XmlElementAttribute("PRODUCT_TYP_T")>
        Public Property PRODUCT_TYP_T() As EXPORTPRODUCT_TYP_T()
            Get
                Return Me.pRODUCT_TYP_TField
            End Get
            Set(value As EXPORTPRODUCT_TYP_T())
                Me.pRODUCT_TYP_TField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     XmlTypeAttribute(AnonymousType:=True)>
    Public Class EXPORTPRODUCT_TYP_EDESC

        Private lINEField As String

        '''<remarks/>
        Public Property LINE() As String
            Get
                Return Me.lINEField
            End Get
            Set(value As String)
                Me.lINEField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     XmlTypeAttribute(AnonymousType:=True)>
    Public Class EXPORTPRODUCT_TYP_EPRICES

        Private vKField As Integer

        Private eKField As Integer

        Private cURRENCYField As String

        '''<remarks/>
        Public Property VK() As Integer
            Get
                Return Me.vKField
            End Get
            Set(value As Integer)
                Me.vKField = value
            End Set
        End Property

        '''<remarks/>
        Public Property EK() As Integer
            Get
                Return Me.eKField
            End Get
            Set(value As Integer)
                Me.eKField = value
            End Set
        End Property

        '''<remarks/>
        Public Property CURRENCY() As String
            Get
                Return Me.cURRENCYField
            End Get
            Set(value As String)
                Me.cURRENCYField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     XmlTypeAttribute(AnonymousType:=True)>
    Public Class EXPORTPRODUCT_TYP_APRICES

        Private vKField As Integer

        Private cURRENCYField As String

        '''<remarks/>
        Public Property VK() As Integer
            Get
                Return Me.vKField
            End Get
            Set(value As Integer)
                Me.vKField = value
            End Set
        End Property

        '''<remarks/>
        Public Property CURRENCY() As String
            Get
                Return Me.cURRENCYField
            End Get
            Set(value As String)
                Me.cURRENCYField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     XmlTypeAttribute(AnonymousType:=True)>
    Public Class EXPORTPRODUCT_TYP_T

        Private dESCField As EXPORTPRODUCT_TYP_TDESC

        '''<remarks/>
        Public Property DESC() As EXPORTPRODUCT_TYP_TDESC
            Get
                Return Me.dESCField
            End Get
            Set(value As EXPORTPRODUCT_TYP_TDESC)
                Me.dESCField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     XmlTypeAttribute(AnonymousType:=True)>
    Public Class EXPORTPRODUCT_TYP_TDESC

        Private lINEField As String

        '''<remarks/>
        Public Property LINE() As String
            Get
                Return Me.lINEField
            End Get
            Set(value As String)
                Me.lINEField = value
            End Set
        End Property
    End Class
End Namespace
