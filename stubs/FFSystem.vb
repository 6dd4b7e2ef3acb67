' Stand-ins for the host framework's FFSystem namespace.
Namespace FFSystem
    ''' <summary>An error that the host framework raises.</summary>
    Public Class FFException
        Inherits Exception
    End Class

    ''' <summary>The host's database wrapper; the subform only creates it.</summary>
    Public Class DatabaseWrapper
    End Class
End Namespace
