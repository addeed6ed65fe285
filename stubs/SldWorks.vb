' Stand-in for the second CAD system's automation library (namespace SldWorks): only the two types
' a few routines name; no such system runs here, so there is never an active document.
Namespace SldWorks

    Public Class SldWorks
        Public ReadOnly Property ActiveDoc As Object
            Get
                Return Nothing
            End Get
        End Property
    End Class

    Public Class PartDoc
    End Class

End Namespace
