Namespace COMDataStructures.AllocateCart
    ''' <summary>
    ''' The targets a workshop program may name in COMParameters.Ziel.
    ''' </summary>
    Public NotInheritable Class Returns
        Public Const Cancel As String = "Cancel"
        Public Const Back As String = "Back"
    End Class
End Namespace
