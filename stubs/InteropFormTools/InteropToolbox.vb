' Stand-in for the Interop Forms Toolkit (Microsoft.InteropFormTools): the one type the code names.
Namespace Microsoft.InteropFormTools
    Public Class InteropToolbox
    End Class
End Namespace
