''' <summary>
''' Carries a registration failure as an ordinary exception that can be serialized.
''' </summary>
<Serializable()> _
Public Class ComRegistrationException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Keeps the underlying failure as InnerException so callers see both the message and its
    ''' cause.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
