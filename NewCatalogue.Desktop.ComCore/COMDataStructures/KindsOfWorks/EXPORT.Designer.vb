Namespace COMDataStructures.KindsOfWorks
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     XmlTypeAttribute(AnonymousType:=True),
     XmlRootAttribute([Namespace]:="", IsNullable:=False)>
    Public Class EXPORT

        Private lABOURField() As EXPORTLABOUR

        '''<remarks/>
        <XmlElementAttribute("LABOUR")>
        Public Property LABOUR() As EXPORTLABOUR()
            Get
                Return Me.lABOURField
            End Get
            Set(value As EXPORTLABOUR())
                Me.lABOURField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     XmlTypeAttribute(AnonymousType:=True)>
    Public Class EXPORTLABOUR

        Private pRICE_INDEXField As String

        Private pRICESField As EXPORTLABOURPRICES

        '''<remarks/>
        Public Property PRICE_INDEX() As String
            Get
                Return Me.pRICE_INDEXField
            End Get
            Set(value As String)
                Me.pRICE_INDEXField = value
            End Set
        End Property

        '''<remarks/>
        Public Property PRICES() As EXPORTLABOURPRICES
            Get
                Return Me.pRICESField
            End Get
            Set(value As EXPORTLABOURPRICES)
                Me.pRICESField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     XmlTypeAttribute(AnonymousType:=True)>
    Public Class EXPORTLABOURPRICES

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
End Namespace
