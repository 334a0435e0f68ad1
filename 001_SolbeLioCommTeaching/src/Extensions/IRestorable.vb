Namespace Extensions
    ''' <summary>
    ''' An object that writes itself to a byte array and reads itself back from one. CreateInstance
    ''' gives a fresh, empty object of the same kind, so a container can restore values whose type it
    ''' only knows through one template instance.
    ''' </summary>
    Public Interface IRestorable
        Sub Restore(ByVal Data() As Byte)
        Function Save() As Byte()
        Function CreateInstance() As IRestorable
    End Interface
End Namespace
