''' <summary>
''' Wraps one integer in a class, so variables copied from each other share one Value.
''' </summary>
Public Class TypeRef
    ''' <summary>
    ''' Untyped, so it holds an Object that Value converts to Integer.
    ''' </summary>
    Private intLocal

    Sub New(ByVal myInput As Integer)
        intLocal = myInput
    End Sub

    Public Property Value() As Integer
        Get
            Return intLocal
        End Get
        Set(ByVal Value As Integer)
            intLocal = Value
        End Set
    End Property

End Class
