''' <summary>
''' The exception thrown by the pipeline's own code. The message "ABORT" means that the user chose
''' to stop the run (ProcessingNodeUI), so the program ends instead of going on.
''' </summary>
<Serializable()> _
Public Class LanmelixException
    Inherits ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
