' The error type SpringExtension.DblClick catches (Catch ... As [Shared].IronException); nothing here raises it.
Namespace [Shared]
    Public Class IronException
        Inherits Exception
    End Class
End Namespace
